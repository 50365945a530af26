/*
 * Reads and writes user download requests kept in a book's header table, resolving the physical
 * table name once from the book name and then building SQL text for each query. Rows are
 * soft-deleted by negating NUM_DOC, so nearly every read filters on NUM_DOC > 0, and Purge is the
 * one method here that physically removes rows. Query results are mapped to
 * CLS_SolicitudUsuario_Info through GetEntityObject(DataRow), while report-style queries return
 * raw DataTables with computed label columns. A static lock serializes almost every database call
 * across all instances, and text values pass through SqlText or SqlIdList before being embedded in
 * SQL.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.DataAccess;
using SATProcessCore.DataLayer;
using SATProcessCore.EntityObjects.Permissions;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    /// <summary>
    /// Instances hold a connection string and the resolved header table name; the constructor must
    /// complete before any query, because every instance query reads HeaderTableName.
    /// </summary>
    public class CLS_SolicitudUsuario_DAL
    {
        private CLS_MAESTRA MaestraDal;

        /// <summary>
        /// Book key passed to the header-table lookups and to the InsertinBook and UpdateinBook
        /// helpers; the methods that take their own connection string also resolve their table from
        /// it.
        /// </summary>
        public const string BookName = "SolicitudUsuario";

        private string _ConnectionString;
        private string _ConnectionStringCentral;

        /// <summary>
        /// Created by the constructor from the settled connection string; in this class it is only
        /// used to look up HeaderTableName.
        /// </summary>
        public CLS_SQLFunctions SQLFunctions;

        public string ConnectionString
        {
            get { return _ConnectionString; }
            set { _ConnectionString = value; }
        }

        public string ConnectionStringCentral
        {
            get { return _ConnectionStringCentral; }
            set { _ConnectionStringCentral = value; }
        }

        /// <summary>
        /// Starts as the book name, but the constructor replaces it with the looked-up physical
        /// table; queries embed it directly, and several methods return null, zero or false, or
        /// throw, when it comes back empty.
        /// </summary>
        public string HeaderTableName = "SolicitudUsuario";

        /// <summary>
        /// Static, so one lock is shared by every instance and by the static UpdateTipoSolicitud;
        /// all locked calls in the process run one at a time, even when they target different
        /// databases.
        /// </summary>
        private static readonly object LockObject = new object();

        /// <summary>
        /// An empty or whitespace argument falls back to the global system connection string.
        /// </summary>
        public CLS_SolicitudUsuario_DAL(string ConnectionString = "")
        {
            if (string.IsNullOrWhiteSpace(ConnectionString))
                this.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
            else
                this.ConnectionString = ConnectionString;

            // These helpers are built only after ConnectionString is settled, so they target the
            // same database the instance will query.
            MaestraDal = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
            SQLFunctions = new CLS_SQLFunctions(this.ConnectionString);
            // The header table name is resolved once here; assigning ConnectionString later does
            // not refresh it.
            HeaderTableName = SQLFunctions.GetHeaderTableName(BookName);
        }

        #region Funciones CRUD - Create, Read, Update, Delete
        /// <summary>
        /// Obtiene el objeto de la solicitud de usuario.
        /// </summary>
        public CLS_SolicitudUsuario_Info GetEntityObject(int Id)
        {

            // Looks up by NUM_DOC without a NUM_DOC > 0 filter; because soft delete negates the
            // number, a positive Id finds only live rows. Returns null when the table name is
            // empty or no row matches, and maps only the first row.
            lock(LockObject)
            {
                if (!string.IsNullOrEmpty(this.HeaderTableName))
                {
                    string Sql = string.Format("SELECT * FROM {0} WHERE NUM_DOC = {1};", this.HeaderTableName, Id);
                    var Dt = SqlHelper.ExecuteDatatable(Sql, this.ConnectionString, 999);

                    if (Dt != null && Dt.Rows.Count > 0)
                        return GetEntityObject(Dt.Rows[0]);
                }
                return null;
            }
        }

        /// <summary>
        /// Obtiene el objeto de la solicitud de usuario.
        /// </summary>
        public CLS_SolicitudUsuario_Info GetEntityObject(string Id)
        {
            // The catch rethrows unchanged, so callers see the original exception. Matches on
            // IdInterno and skips soft-deleted rows; if several live rows share an IdInterno,
            // which one comes first is up to the database, since there is no ORDER BY.
            try
            {
                lock(LockObject)
                {
                    if (!string.IsNullOrEmpty(this.HeaderTableName))
                    {

                        // SqlText doubles single quotes so the id stays inside the quoted literal.
                        var Sql = string.Format("SELECT * FROM {0} WHERE IdInterno = '{1}' AND NUM_DOC > 0;", this.HeaderTableName, SqlText(Id));

                        var Dt = SqlHelper.ExecuteDatatable(Sql, this.ConnectionString, 999);

                        if (Dt != null && Dt.Rows.Count > 0)
                            return GetEntityObject(Dt.Rows[0]);
                    }

                    return null;
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        ///<summary>
        /// Obtiene el Entity Object de una fila de datos.
        /// </summary>
        /// <param name="row">Fila de datos</param>
        public CLS_SolicitudUsuario_Info GetEntityObject(DataRow row)
        {

            // Every column read below must exist in the row, because indexing a DataRow by a
            // missing column name throws; projections such as the one built by
            // GetActiveUserRequestOnCentralProject therefore cannot be mapped. NULL columns are
            // skipped and leave the property at its default.
            if (row != null)
            {
                var SolicitudUsuario = new CLS_SolicitudUsuario_Info();
                if (row["NUM_DOC"] != DBNull.Value) SolicitudUsuario.Id = Convert.ToInt32(row["NUM_DOC"]);
                if (row["IdInterno"] != DBNull.Value) SolicitudUsuario.IdInterno = row["IdInterno"].ToString();
                if (row["Fecha"] != DBNull.Value) SolicitudUsuario.Fecha = Convert.ToDateTime(row["Fecha"]);
                // Enum.Parse accepts either a member name or numeric text; Insert stores the
                // number, so a stored value of 1 parses to the member whose value is 1.
                if (row["TipoComprobante"] != DBNull.Value) SolicitudUsuario.TipoComprobante = (CLS_SolicitudUsuario_Info.Tipo_Comprobante)Enum.Parse(typeof(CLS_SolicitudUsuario_Info.Tipo_Comprobante), row["TipoComprobante"].ToString());
                if (row["TipoSolicitud"] != DBNull.Value) SolicitudUsuario.TipoSolicitud = row["TipoSolicitud"].ToString();
                if (row["FechaInicial"] != DBNull.Value) SolicitudUsuario.FechaInicial = Convert.ToDateTime(row["FechaInicial"]);
                if (row["FechaFinal"] != DBNull.Value) SolicitudUsuario.FechaFinal = Convert.ToDateTime(row["FechaFinal"]);

                if (row["ModoEnvio"] != DBNull.Value) SolicitudUsuario.ModoEnvio = (CLS_SolicitudUsuario_Info.Modo_Envio)Enum.Parse(typeof(CLS_SolicitudUsuario_Info.Modo_Envio), row["ModoEnvio"].ToString());
                if (row["TotalComprobantes"] != DBNull.Value) SolicitudUsuario.TotalComprobantes = Convert.ToInt32(row["TotalComprobantes"]);
                if (row["EstatusSolicitud"] != DBNull.Value) SolicitudUsuario.EstatusSolicitud = (CLS_SolicitudUsuario_Info.Estatus_Solicitud)Enum.Parse(typeof(CLS_SolicitudUsuario_Info.Estatus_Solicitud), row["EstatusSolicitud"].ToString());

                if (row["Metadatos"] != DBNull.Value) SolicitudUsuario.Metadatos = Convert.ToBoolean(row["Metadatos"]);
                if (row["CFDI"] != DBNull.Value) SolicitudUsuario.CFDI = Convert.ToBoolean(row["CFDI"]);
                if (row["CheckMetadatos"] != DBNull.Value) SolicitudUsuario.CheckMetadatos = Convert.ToBoolean(row["CheckMetadatos"]);
                if (row["CheckCFDI"] != DBNull.Value) SolicitudUsuario.CheckCFDI = Convert.ToBoolean(row["CheckCFDI"]);
                if (row["CheckSolicitudesSAT"] != DBNull.Value) SolicitudUsuario.CheckSolicitudesSAT = Convert.ToBoolean(row["CheckSolicitudesSAT"]);
                if (row["PorcentajeDescarga"] != DBNull.Value) SolicitudUsuario.PorcentajeDescarga = Convert.ToDouble(row["PorcentajeDescarga"]);
                if (row["Mensaje"] != DBNull.Value) SolicitudUsuario.Mensaje = row["Mensaje"].ToString();
                if (row["idProyecto"] != DBNull.Value) SolicitudUsuario.IdProject = Convert.ToInt32(row["idProyecto"]);
                if (row["NombreProyecto"] != DBNull.Value) SolicitudUsuario.NombreProyecto = row["NombreProyecto"].ToString();
                if (row["TipoRepaso"] != DBNull.Value) SolicitudUsuario.TipoRepaso = (CLS_SolicitudUsuario_Info.Tipo_Repaso)Enum.Parse(typeof(CLS_SolicitudUsuario_Info.Tipo_Repaso), row["TipoRepaso"].ToString());
                if (row["IdRepaso"] != DBNull.Value) SolicitudUsuario.IdRepaso = Convert.ToInt32(row["IdRepaso"]);
                if (row["IsACheck"] != DBNull.Value) SolicitudUsuario.IsACheck = Convert.ToBoolean(row["IsACheck"]);
                if (row["IsAHistoric"] != DBNull.Value) SolicitudUsuario.IsAHistoric = Convert.ToBoolean(row["IsAHistoric"]);
                if (row["AnalysisID"] != DBNull.Value) SolicitudUsuario.AnalysisID = Convert.ToInt32(row["AnalysisID"]);

                if (row["LastStatusUpdate"] != DBNull.Value)
                    SolicitudUsuario.LastStatusUpdate = Convert.ToDateTime(row["LastStatusUpdate"]);

                if (row["IsScheduled"] != DBNull.Value) SolicitudUsuario.IsScheduled = Convert.ToBoolean(row["IsScheduled"]);
                if (row["IsRescheduled"] != DBNull.Value) SolicitudUsuario.IsRescheduled = Convert.ToBoolean(row["IsRescheduled"]);
                if (row["ScheduledDocumentID"] != DBNull.Value) SolicitudUsuario.ScheduledDocumentID = Convert.ToInt32(row["ScheduledDocumentID"]);
                if (row["ParentUserRequest"] != DBNull.Value) SolicitudUsuario.ParentUserRequest = Convert.ToString(row["ParentUserRequest"]);

                if (row["DownloadedMetadata"] != DBNull.Value) SolicitudUsuario.DownloadedMetadata = Convert.ToBoolean(row["DownloadedMetadata"]);
                if (row["ByWebScraping"] != DBNull.Value) SolicitudUsuario.ByWebScraping = Convert.ToBoolean(row["ByWebScraping"]);
                if (row["ProcessingStartDate"] != DBNull.Value)
                    SolicitudUsuario.ProcessingStartDate = Convert.ToDateTime(row["ProcessingStartDate"]);

                // Priority is read as an integer and cast rather than parsed, so any stored number
                // becomes an enum value even when no member has that number.
                if (row["Priority"] != DBNull.Value) SolicitudUsuario.Priority = (CLS_SolicitudUsuario_Info.RequestPriority)Convert.ToInt32(row["Priority"]);

                return SolicitudUsuario;
            }

            // Reached only when the row is null.
            throw new ArgumentNullException("El Valor del registro especificado está vacio.");
        }

        /// <summary>
        /// Returns whatever InsertinBook returns, or 0 when the object is null or the header table
        /// name is empty. Any failure is rethrown as a plain Exception carrying only the original
        /// message.
        /// </summary>
        public int Insert(CLS_SolicitudUsuario_Info SolicitudUsuario)
        {
            try
            {
                lock(LockObject)
                {
                    if (SolicitudUsuario != null)
                    {
                        // Enum fields are written as their integer value and booleans as True or
                        // False text, while dates use DateTime.ToString with the current culture.
                        // NombreProyecto is normalized to an empty string when it is null or
                        // whitespace.
                        var lstParams = new List<CLS_FieldValues>
                    {
                        new CLS_FieldValues("IdInterno", SolicitudUsuario.IdInterno, FieldType.ftString),
                        new CLS_FieldValues("Fecha", SolicitudUsuario.Fecha.ToString().Trim(), FieldType.ftDate),
                        new CLS_FieldValues("TipoComprobante", ((int)SolicitudUsuario.TipoComprobante).ToString(), FieldType.ftList),
                        new CLS_FieldValues("TipoSolicitud", SolicitudUsuario.TipoSolicitud, FieldType.ftString),
                        new CLS_FieldValues("FechaInicial", SolicitudUsuario.FechaInicial.ToString().Trim(), FieldType.ftDate),
                        new CLS_FieldValues("FechaFinal", SolicitudUsuario.FechaFinal.ToString().Trim(), FieldType.ftDate),
                        new CLS_FieldValues("ModoEnvio", ((int)SolicitudUsuario.ModoEnvio).ToString(), FieldType.ftList),
                        new CLS_FieldValues("TotalComprobantes", SolicitudUsuario.TotalComprobantes.ToString(), FieldType.ftList),
                        new CLS_FieldValues("EstatusSolicitud", ((int)SolicitudUsuario.EstatusSolicitud).ToString(), FieldType.ftList),
                        new CLS_FieldValues("Mensaje", SolicitudUsuario.Mensaje, FieldType.ftString),
                        new CLS_FieldValues("Metadatos", SolicitudUsuario.Metadatos.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("CFDI", SolicitudUsuario.CFDI.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("CheckMetadatos", SolicitudUsuario.CheckMetadatos.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("CheckCFDI", SolicitudUsuario.CheckCFDI.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("CheckSolicitudesSAT", SolicitudUsuario.CheckSolicitudesSAT.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("PorcentajeDescarga", SolicitudUsuario.PorcentajeDescarga.ToString(), FieldType.ftList),
                        new CLS_FieldValues("idProyecto", SolicitudUsuario.IdProject.ToString(), FieldType.ftList),
                        new CLS_FieldValues("NombreProyecto",
                            string.IsNullOrWhiteSpace(SolicitudUsuario.NombreProyecto)
                                ? ""
                                : SolicitudUsuario.NombreProyecto.ToString(), FieldType.ftString),
                        new CLS_FieldValues("TipoRepaso", ((int)SolicitudUsuario.TipoRepaso).ToString(), FieldType.ftList),
                        new CLS_FieldValues("IdRepaso", SolicitudUsuario.IdRepaso.ToString(), FieldType.ftList),
                        new CLS_FieldValues("IsACheck", SolicitudUsuario.IsACheck.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("IsAHistoric", SolicitudUsuario.IsAHistoric.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("AnalysisID", SolicitudUsuario.AnalysisID.ToString(), FieldType.ftList),
                        new CLS_FieldValues("IsScheduled", SolicitudUsuario.IsScheduled.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("IsRescheduled", SolicitudUsuario.IsRescheduled.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("ScheduledDocumentID", SolicitudUsuario.ScheduledDocumentID.ToString(), FieldType.ftList),
                        new CLS_FieldValues("ParentUserRequest", SolicitudUsuario.ParentUserRequest?.Trim(), FieldType.ftString),
                        new CLS_FieldValues("DownloadedMetadata", SolicitudUsuario.DownloadedMetadata.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("ByWebScraping", SolicitudUsuario.ByWebScraping.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("Priority", ((int)SolicitudUsuario.Priority).ToString(), FieldType.ftList)
                    };

                        // Optional dates still at DateTime.MinValue are left out of the field list
                        // instead of being written as that value.
                        if (SolicitudUsuario.LastStatusUpdate != DateTime.MinValue)
                            lstParams.Add(new CLS_FieldValues("LastStatusUpdate", SolicitudUsuario.LastStatusUpdate.ToString().Trim(), FieldType.ftDate));

                        if (SolicitudUsuario.ProcessingStartDate != DateTime.MinValue)
                            lstParams.Add(new CLS_FieldValues("ProcessingStartDate", SolicitudUsuario.ProcessingStartDate.ToString().Trim(), FieldType.ftDate));

                        if (!string.IsNullOrEmpty(this.HeaderTableName))
                        {
                            return Functions.InsertinBook(BookName, lstParams, null, this.ConnectionString);
                        }
                    }

                    return 0;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Builds the same field list as Insert and writes it to the record whose NUM_DOC equals
        /// SolicitudUsuario.Id; returns UpdateinBook's result, or 0 for a null object or an empty
        /// header name.
        /// </summary>
        public int Update(CLS_SolicitudUsuario_Info SolicitudUsuario)
        {
            try
            {
                lock(LockObject)
                {
                    if (SolicitudUsuario != null)
                    {
                        // Differs from Insert only in NombreProyecto, which is passed as null when
                        // the property is null rather than being replaced with an empty string.
                        List<CLS_FieldValues> lstParams = new List<CLS_FieldValues>
                    {
                        new CLS_FieldValues("IdInterno", SolicitudUsuario.IdInterno, FieldType.ftString),
                        new CLS_FieldValues("Fecha", SolicitudUsuario.Fecha.ToString().Trim(), FieldType.ftDate),
                        new CLS_FieldValues("TipoComprobante", ((int)SolicitudUsuario.TipoComprobante).ToString(), FieldType.ftList),
                        new CLS_FieldValues("TipoSolicitud", SolicitudUsuario.TipoSolicitud, FieldType.ftString),
                        new CLS_FieldValues("FechaInicial", SolicitudUsuario.FechaInicial.ToString().Trim(), FieldType.ftDate),
                        new CLS_FieldValues("FechaFinal", SolicitudUsuario.FechaFinal.ToString().Trim(), FieldType.ftDate),
                        new CLS_FieldValues("ModoEnvio", ((int)SolicitudUsuario.ModoEnvio).ToString(), FieldType.ftList),
                        new CLS_FieldValues("TotalComprobantes", SolicitudUsuario.TotalComprobantes.ToString(), FieldType.ftList),
                        new CLS_FieldValues("EstatusSolicitud", ((int)SolicitudUsuario.EstatusSolicitud).ToString(), FieldType.ftList),
                        new CLS_FieldValues("Mensaje", SolicitudUsuario.Mensaje, FieldType.ftString),
                        new CLS_FieldValues("Metadatos", SolicitudUsuario.Metadatos.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("CFDI", SolicitudUsuario.CFDI.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("CheckMetadatos", SolicitudUsuario.CheckMetadatos.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("CheckCFDI", SolicitudUsuario.CheckCFDI.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("CheckSolicitudesSAT", SolicitudUsuario.CheckSolicitudesSAT.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("PorcentajeDescarga", SolicitudUsuario.PorcentajeDescarga.ToString(), FieldType.ftList),
                        new CLS_FieldValues("idProyecto", SolicitudUsuario.IdProject.ToString(), FieldType.ftList),
                        new CLS_FieldValues("NombreProyecto", SolicitudUsuario.NombreProyecto?.ToString(), FieldType.ftString),
                        new CLS_FieldValues("TipoRepaso", ((int)SolicitudUsuario.TipoRepaso).ToString(), FieldType.ftList),
                        new CLS_FieldValues("IdRepaso", SolicitudUsuario.IdRepaso.ToString(), FieldType.ftList),
                        new CLS_FieldValues("IsACheck", SolicitudUsuario.IsACheck.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("IsAHistoric", SolicitudUsuario.IsAHistoric.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("AnalysisID", SolicitudUsuario.AnalysisID.ToString(), FieldType.ftList),
                        new CLS_FieldValues("IsScheduled", SolicitudUsuario.IsScheduled.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("IsRescheduled", SolicitudUsuario.IsRescheduled.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("ScheduledDocumentID", SolicitudUsuario.ScheduledDocumentID.ToString(), FieldType.ftList),
                        new CLS_FieldValues("ParentUserRequest", SolicitudUsuario.ParentUserRequest?.Trim(), FieldType.ftString),
                        new CLS_FieldValues("DownloadedMetadata", SolicitudUsuario.DownloadedMetadata.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("ByWebScraping", SolicitudUsuario.ByWebScraping.ToString(), FieldType.ftBoolean),
                        new CLS_FieldValues("Priority", ((int)SolicitudUsuario.Priority).ToString(), FieldType.ftList)
                    };

                        // Dates still at DateTime.MinValue are omitted from the field list passed
                        // to UpdateinBook.
                        if (SolicitudUsuario.LastStatusUpdate != DateTime.MinValue)
                            lstParams.Add(new CLS_FieldValues("LastStatusUpdate", SolicitudUsuario.LastStatusUpdate.ToString().Trim(), FieldType.ftDate));

                        if (SolicitudUsuario.ProcessingStartDate != DateTime.MinValue)
                            lstParams.Add(new CLS_FieldValues("ProcessingStartDate", SolicitudUsuario.ProcessingStartDate.ToString().Trim(), FieldType.ftDate));

                        if (!string.IsNullOrEmpty(this.HeaderTableName))
                            return Functions.UpdateinBook(BookName, lstParams, null, (long)SolicitudUsuario.Id, this.ConnectionString);
                    }

                    return 0;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        public int Delete(int Id)
        {
            lock(LockObject)
            {
                return Convert.ToInt32(
                    SqlHelper.ExecuteNonQuery(
                        string.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", this.HeaderTableName, Id),
                        this.ConnectionString,
                        999
                    )
                );
            }
        }

        /// <summary>
        /// Physically deletes every row with the given IdInterno, including rows already
        /// soft-deleted by Delete, since there is no NUM_DOC filter.
        /// </summary>
        public int Purge(string internalId)
        {
            lock(LockObject)
            {
                return Convert.ToInt32(
                           SqlHelper.ExecuteNonQuery(
                               "DELETE FROM " + HeaderTableName + " WHERE IdInterno = '" + SqlText(internalId) + "'; SELECT @@RowCount",
                               this.ConnectionString,
                               999
                           )
                       );
            }
        }

        #endregion

        /// <summary>
        /// Obtiene todas las solicitudes realizadas, que no tengan estatus completado.
        /// </summary>
        public DataTable GetSolicitudes()
        {
            // Returns every live row whose status is not Completado, as a raw DataTable with all
            // columns; errors are rethrown with a GetSolicitudes prefix.
            try
            {
                lock(LockObject)
                {
                    System.Text.StringBuilder Sql = new System.Text.StringBuilder();
                    // The column names are passed as format arguments and the status as its
                    // numeric value, giving a clause of the form NUM_DOC > 0 AND EstatusSolicitud
                    // <> n.
                    Sql.AppendFormat("SELECT * FROM {0} WHERE {1} > 0 AND {2} <> {3}", this.HeaderTableName,
                        "NUM_DOC", "EstatusSolicitud", Convert.ToInt16(CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado));

                    return SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 999);
                }
            }
            catch (Exception EX)
            {
                throw new Exception("GetSolicitudes: " + EX.Message);
            }
        }

        /// <summary>
        /// Uses the same status filter as GetSolicitudes, but limits the results to the given
        /// projects and returns a projected set of columns with text labels for the send mode and
        /// execution type. The result lacks columns that GetEntityObject(DataRow) reads, so it
        /// cannot be passed to that method.
        /// </summary>
        public DataTable GetActiveUserRequestOnCentralProject(string filterProjectIDs)
        {
            try
            {
                lock(LockObject)
                {
                    System.Text.StringBuilder Sql = new System.Text.StringBuilder();
                    Sql.AppendLine("SELECT NUM_DOC, IdInterno, TipoComprobante, Fecha, FHA_ALTA, FechaInicial, FechaFinal, TotalComprobantes, TipoSolicitud,");
                    // A modoenvio value outside 0 to 2 gets a NULL label, because this CASE has no
                    // ELSE.
                    Sql.AppendLine("CASE modoenvio");
                    Sql.AppendLine("WHEN 0 THEN 'Manual'");
                    Sql.AppendLine("WHEN 1 THEN 'ServerZero'");
                    Sql.AppendLine("WHEN 2 THEN 'Automático' END modoenvio,");
                    Sql.AppendLine("PorcentajeDescarga, EstatusSolicitud, Mensaje, idProyecto, NombreProyecto,");
                    // The WHEN branches are tried in order, so a historic request is labeled
                    // 'Solicitud Histórica' even when idrepaso is 0, and ISNULL makes a NULL
                    // IsAHistoric count as 0. With idrepaso 0, a modoenvio of 2 gives 'Tarea
                    // Diaria' and a modoenvio of 0 gives 'Envío Solicitud'. Any other idrepaso
                    // falls through to the tiporepaso labels, where a value outside 0 to 2 yields
                    // NULL.
                    Sql.AppendLine("CASE");
                    Sql.AppendLine("WHEN ISNULL(IsAHistoric, 0) = 1 THEN");
                    Sql.AppendLine("'Solicitud Histórica'");
                    Sql.AppendLine("WHEN idrepaso = 0 AND modoenvio > 0 THEN");
                    Sql.AppendLine("'Tarea Diaria'");
                    Sql.AppendLine("WHEN idrepaso = 0 AND modoenvio = 0 THEN");
                    Sql.AppendLine("'Envío Solicitud'");
                    Sql.AppendLine("ELSE");
                    Sql.AppendLine("    CASE tiporepaso");
                    Sql.AppendLine("    WHEN 0 THEN 'Repaso Semanal'");
                    Sql.AppendLine("");
                    Sql.AppendLine("    WHEN 1 THEN 'Repaso Mensual'");
                    Sql.AppendLine("");
                    Sql.AppendLine("    WHEN 2 THEN 'Repaso Especial' END");
                    Sql.AppendLine("END");
                    Sql.AppendLine("tipoejecucion");
                    Sql.AppendLine(string.Format("FROM {0} WHERE {1} > 0 AND {2} <> {3} ",
                        this.HeaderTableName, "NUM_DOC", "EstatusSolicitud",
                        Convert.ToInt16(CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado)));
                    // SqlIdList strips everything except digits, commas, minus signs and
                    // whitespace, so "3,7x" becomes "3,7". An empty or all-invalid filter leaves
                    // the IN list empty, which SQL Server rejects, and the error comes back with
                    // the GetSolicitudes prefix used by the catch below.
                    Sql.AppendLine("AND idProyecto IN (" + SqlIdList(filterProjectIDs) + ")");

                    return SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 999);
                }
            }
            catch (Exception EX)
            {
                throw new Exception("GetSolicitudes: " + EX.Message);
            }
        }
        /// <summary>
        /// Obtiene todas las solicitudes realizadas que no sean de metadatos.
        /// </summary>
        public DataTable GetSolicitudesCorp(Project ProjectInfo, string ConnectionString)
        {
            // Works against the connection string passed in, not the instance's: the header table
            // is looked up there and the query runs there. Every live row whose TipoSolicitud is
            // not 'Metadatos' is returned with an added PROJECT_KEY column holding
            // ProjectInfo.Key. A NULL TipoSolicitud also fails the <> test, so those rows are left
            // out, and a null ProjectInfo fails when Key is read.
            try
            {
                lock(LockObject)
                {
                    string _HeaderTableName = new CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);

                    StringBuilder Sql = new StringBuilder();

                    Sql.AppendLine("DECLARE @PROJECT_KEY VARCHAR(50);");
                    Sql.AppendLine("DECLARE @PROJECT_NAME VARCHAR(150);");
                    Sql.AppendLine("DECLARE @PROJECT_ID INT;");
                    // The key is escaped and stored in a T-SQL variable so the SELECT can return
                    // it as a constant column on every row.
                    Sql.AppendLine("SET @PROJECT_KEY = '" + SqlText(ProjectInfo.Key) + "';");

                    Sql.AppendFormat("SELECT *, @PROJECT_KEY AS PROJECT_KEY FROM {0} WHERE {1} > 0 AND {2} <> 'Metadatos'", _HeaderTableName, "NUM_DOC", "TipoSolicitud");

                    return SqlHelper.ExecuteDatatable(Sql.ToString(), ConnectionString, 999);

                }
            }
            catch (Exception EX)
            {
                throw new Exception("GetSolicitudesCorp: " + EX.Message);
            }
        }
        /// <summary>
        /// Obtiene todas las solicitudes con estatus completado.
        /// </summary>
        public DataTable GetHistorial()
        {
            // Returns live Completado rows with two constant columns appended: a company name and
            // the configured project code.
            try
            {
                lock(LockObject)
                {

                    string project = string.Empty;

                    CLS_CompaniaInfo CompanyInfo = new CLS_CompaniaBAL() { ConnectionString = this.ConnectionString }.GetCompaniaInfo();

                    // RazonSocial is used when it is not blank; otherwise NombreComercial is used,
                    // even if it is empty too.
                    if (!string.IsNullOrWhiteSpace(CompanyInfo.RazonSocial))
                    {
                        project = CompanyInfo.RazonSocial;
                    }
                    else
                    {
                        project = CompanyInfo.NombreComercial;
                    }
                    System.Text.StringBuilder Sql = new System.Text.StringBuilder();
                    Sql.AppendLine("DECLARE @PROJECT_NAME NVARCHAR(150); SET @PROJECT_NAME = '" + SqlText(project) + "';");
                    // ProjectCode is written as a quoted string and assigned to an INT variable,
                    // so SQL Server converts it implicitly and the batch fails if the code is not
                    // numeric.
                    Sql.AppendLine("DECLARE @PROJECT_ID INT; SET @PROJECT_ID = '" + LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode + "';");

                    Sql.AppendFormat("SELECT *, @PROJECT_NAME AS PROJECT_NAME, @PROJECT_ID AS PROJECT_ID " +
                                      "FROM {0} WHERE {1} > 0 AND {2} = {3}",
                        this.HeaderTableName, "NUM_DOC", "EstatusSolicitud",
                        Convert.ToInt16(CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado));

                    return SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 999);
                }
            }
            catch (Exception EX)
            {
                throw new Exception("GetHistorial: " + EX.Message);
            }
        }

        /// <summary>
        /// Same projection, labels and project filtering as GetActiveUserRequestOnCentralProject,
        /// but it keeps only Completado rows; errors carry the GetHistorial prefix.
        /// </summary>
        public DataTable GetHistoricalUserRequestsOnCentralProject(string filterProjectIDs)
        {
            try
            {
                lock(LockObject)
                {
                    System.Text.StringBuilder Sql = new System.Text.StringBuilder();
                    Sql.AppendLine("SELECT NUM_DOC, IdInterno, TipoComprobante, Fecha, FHA_ALTA, FechaInicial, FechaFinal, TotalComprobantes, TipoSolicitud,");
                    Sql.AppendLine("CASE modoenvio");
                    Sql.AppendLine("WHEN 0 THEN 'Manual'");
                    Sql.AppendLine("WHEN 1 THEN 'ServerZero'");
                    Sql.AppendLine("WHEN 2 THEN 'Automático' END modoenvio,");
                    Sql.AppendLine("PorcentajeDescarga, EstatusSolicitud, Mensaje, idProyecto, NombreProyecto,");
                    Sql.AppendLine("CASE");
                    Sql.AppendLine("WHEN ISNULL(IsAHistoric, 0) = 1 THEN");
                    Sql.AppendLine("'Solicitud Histórica'");
                    Sql.AppendLine("WHEN idrepaso = 0 AND modoenvio > 0 THEN");
                    Sql.AppendLine("'Tarea Diaria'");
                    Sql.AppendLine("WHEN idrepaso = 0 AND modoenvio = 0 THEN");
                    Sql.AppendLine("'Envío Solicitud'");
                    Sql.AppendLine("ELSE");
                    Sql.AppendLine("    CASE tiporepaso");
                    Sql.AppendLine("    WHEN 0 THEN 'Repaso Semanal'");
                    Sql.AppendLine("");
                    Sql.AppendLine("    WHEN 1 THEN 'Repaso Mensual'");
                    Sql.AppendLine("");
                    Sql.AppendLine("    WHEN 2 THEN 'Repaso Especial' END");
                    Sql.AppendLine("END");
                    Sql.AppendLine("tipoejecucion");
                    Sql.AppendLine(string.Format("FROM {0} WHERE {1} > 0 AND {2} = {3} ",
                        this.HeaderTableName, "NUM_DOC", "EstatusSolicitud",
                        Convert.ToInt16(CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado)));
                    // SqlIdList filters the project list here too, so an empty list makes the
                    // query fail in the same way.
                    Sql.AppendLine("AND idProyecto IN (" + SqlIdList(filterProjectIDs) + ")");

                    return SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 999);
                }
            }
            catch (Exception EX)
            {
                throw new Exception("GetHistorial: " + EX.Message);
            }
        }

        /// <summary>
        /// Obtiene todas las solicitudes con estatus completado.
        /// </summary>
        public DataTable GetHistorialCorp(Project ProjectInfo, string ConnectionString)
        {
            // Like GetSolicitudesCorp, this resolves the table and runs the query through the
            // connection string passed in, returning live Completado rows with the PROJECT_KEY
            // column added.
            try
            {
                lock(LockObject)
                {
                    string _HeaderTableName = new CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);

                    System.Text.StringBuilder Sql = new System.Text.StringBuilder();

                    Sql.AppendLine("DECLARE @PROJECT_KEY VARCHAR(50);");
                    Sql.AppendLine("DECLARE @PROJECT_NAME VARCHAR(150);");
                    Sql.AppendLine("DECLARE @PROJECT_ID INT;");
                    Sql.AppendLine("SET @PROJECT_KEY = '" + SqlText(ProjectInfo.Key) + "';");

                    // The status is cast to short for formatting, which prints the same number as
                    // the Convert.ToInt16 calls used in the other queries.
                    Sql.AppendFormat("SELECT *, @PROJECT_KEY AS PROJECT_KEY FROM {0} WHERE {1} > 0 AND {2} = {3} ",
                        _HeaderTableName, "NUM_DOC", "EstatusSolicitud",
                        (short)CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado);

                    return SqlHelper.ExecuteDatatable(Sql.ToString(), ConnectionString, 999);
                }
            }
            catch (Exception EX)
            {
                throw new Exception("GetHistorialCorp: " + EX.Message);
            }
        }

        /// <summary>
        /// Returns a small projection of the live rows with the given IdInterno, using the caller's
        /// connection string; the aliases rename columns as they stand, including TipoComprobante
        /// as RFCEmisor. Returns null, not an empty table, when the header table name cannot be
        /// resolved, and the catch keeps the original exception as InnerException.
        /// </summary>
        public DataTable getSolicitudesInfo(string idGenerico, string ConnectionString)
        {
            DataTable Results = null;
            try
            {
                lock(LockObject)
                {
                    string _HeaderTableName =
                        new CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(_HeaderTableName))
                    {
                        string Sql = string.Format(
                            "select IdInterno as IdSolicitud,Fecha as FechaSolicitud,TipoComprobante as RFCEmisor, " +
                            "FechaInicial,FechaFinal,EstatusSolicitud as EstatusAuditaNET " +
                            "from {0} where NUM_DOC>0 AND IdInterno='{1}'",
                            _HeaderTableName, SqlText(idGenerico));

                        Results = SqlHelper.ExecuteDatatable(Sql, ConnectionString, 999);
                    }

                    return Results;
                }
            }
            catch (Exception EX)
            {
                throw new Exception("getSolicitudesInfo:" + EX.Message, EX);
            }
        }

        /// <summary>
        /// Same lookup as GetEntityObject(string): it returns the first live row with that
        /// IdInterno, or null when there is none or the table name is empty. Errors are rewrapped
        /// with the method name.
        /// </summary>
        public CLS_SolicitudUsuario_Info getSolicitudUsuarioInfobyId(string idGenerico)
        {
            try
            {
                lock(LockObject)
                {
                    if (!string.IsNullOrEmpty(this.HeaderTableName))
                    {
                        string Sql = string.Format("SELECT * FROM {0} WHERE IdInterno = '{1}' and NUM_DOC>0", this.HeaderTableName, SqlText(idGenerico));
                        var Dt = SqlHelper.ExecuteDatatable(Sql, this.ConnectionString, 999);

                        if (Dt != null && Dt.Rows.Count > 0) return GetEntityObject(Dt.Rows[0]);
                    }

                    return null;
                }
            }
            catch (Exception EX)
            {
                throw new Exception("getSolicitudUsuarioInfobyId: " + EX.Message);
            }
        }

        /// <summary>
        /// Counts the live requests of one project that are neither Completado nor Cancelado and
        /// whose start or end date falls in the given year and month.
        /// </summary>
        public int GetSolicitudesFaltantes(int anio, int mes, int project_id)
        {
            try
            {
                lock(LockObject)
                {
                    // Obtener el número de tareas con estatus diferente a completado/cancelado, para el mes en cuestion y el proyecto dado.
                    if (!string.IsNullOrEmpty(this.HeaderTableName))
                    {
                        var sql = new StringBuilder();
                        sql.AppendFormat("select count(*) as SolicitudesFaltantes from {0} ", this.HeaderTableName);
                        sql.AppendFormat("where NUM_DOC > 0 and IdProyecto = {0}  ", project_id);
                        sql.AppendFormat("and EstatusSolicitud != {0} and EstatusSolicitud != {1} ",
                            (int)CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado,
                            (int)CLS_SolicitudUsuario_Info.Estatus_Solicitud.Cancelado);
                        // A request running from the 28th of one month to the 3rd of the next
                        // counts for both months; a request that starts in one month and ends two
                        // months later counts for those two months but not for the month in
                        // between.
                        sql.AppendFormat(
                            "and ((year(fechainicial) = {0} and month(fechainicial) = {1}) or (year(fechafinal) = {0} and month(fechafinal) = {1}));",
                            anio, mes);

                        // COUNT(*) comes back as a boxed int, so the direct cast unboxes it
                        // without conversion.
                        return (int)SqlHelper.ExecuteScalar(sql.ToString(), this.ConnectionString, 999);
                    }
                    return 0;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("GetSolicitudesFaltantes: " + ex.Message);
            }
        }

        /// <summary>
        /// Answers whether completed monthly reviews with at least two distinct TipoComprobante
        /// values exist for the project with FechaInicial in the given month. Returns false when
        /// the table name is empty; errors carry the GetSolicitudesFaltantes prefix.
        /// </summary>
        public bool ExisteRepasoMensualTerminado(int anio, int mes, int project_id)
        {
            // Cantidad de repasos mensuales terminados deben de ser 2 por mes/año
            try
            {
                lock(LockObject)
                {
                    if (!string.IsNullOrEmpty(this.HeaderTableName))
                    {
                        // Crear tabla temporal agrupando por tipo comprobante.
                        var sql = new StringBuilder();
                        // SELECT INTO with GROUP BY leaves one row in #tmp per distinct
                        // TipoComprobante. Two completed reviews of type 0 give one row and a
                        // false result, while one review of type 0 and one of type 1 give two rows
                        // and true.
                        sql.AppendFormat("select TipoComprobante into #tmp from {0} ", this.HeaderTableName);
                        sql.AppendFormat("where NUM_DOC > 0 and IdProyecto = {0} ", project_id);
                        sql.AppendFormat("and TipoRepaso = {0} and EstatusSolicitud = {1} ", (int)CLS_SolicitudUsuario_Info.Tipo_Repaso.Mensual, (int)CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado);
                        sql.AppendFormat("and (year(fechainicial) = {0} and month(fechainicial) = {1}) ", anio, mes);
                        sql.AppendFormat("group by TipoComprobante;", anio, mes);

                        // Contar cantidad de tipos comprobante (debe ser 2).
                        sql.AppendLine("declare @count int; set @count = 0;");
                        sql.AppendLine("select @count = count(*) from #tmp;");
                        // The scalar is cast to bool below, so the batch must produce a single bit
                        // value as its first result; #tmp is dropped after that in the same batch.
                        sql.AppendLine("if @count>=2 select cast(1 as bit); else select cast(0 as bit);");
                        sql.AppendLine("drop table #tmp;");

                        return (bool)SqlHelper.ExecuteScalar(sql.ToString(), this.ConnectionString, 999);
                    }
                    return false;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("GetSolicitudesFaltantes: " + ex.Message);
            }
        }

        /// <summary>
        /// Counts imported metadata rows that also appear in gMaestraSAT within a date range, seen
        /// from the company's side as either issuer or receiver.
        /// </summary>
        public int GetCountImportedMetadata(DateTime FechaInicial, DateTime FechaFinal, int TipoComprobante, bool isAHistoric = false)
        {
            try
            {
                lock(LockObject)
                {
                    var _CLS_MAESTRA = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                    var c = new CLS_CompaniaBAL() { ConnectionString = this.ConnectionString }.GetCompaniaInfo();

                    // isAHistoric switches the metadata source to the MetadatosHistoricos book;
                    // the gMaestraSAT table is joined in either case.
                    string _HeaderTableName = isAHistoric ? _CLS_MAESTRA.GetHeaderTableName("MetadatosHistoricos") : _CLS_MAESTRA.GetHeaderTableName("gMetadatosSAT");
                    string _HeaderTableNamegMaestraSAT = _CLS_MAESTRA.GetHeaderTableName("gMaestraSAT");

                    System.Text.StringBuilder SQL = new System.Text.StringBuilder();

                    SQL.AppendLine("SELECT COUNT(M.UUID) AS REGISTROS FROM " + _HeaderTableName + " AS M ");
                    SQL.AppendLine("INNER JOIN " + _HeaderTableNamegMaestraSAT + " AS MA ");
                    // Both sides are forced to the database default collation, so the comparison
                    // works even when the two UUID columns were created with different collations.
                    // The NUM_DOC conditions sit in the ON clause, which for an inner join filters
                    // the same way as WHERE.
                    SQL.AppendLine("ON M.UUID COLLATE DATABASE_DEFAULT = MA.UUIDSAT COLLATE DATABASE_DEFAULT ");
                    SQL.AppendLine("AND M.NUM_DOC > 0 ");
                    SQL.AppendLine("AND MA.NUM_DOC > 0 ");
                    SQL.AppendLine("WHERE ");
                    // Only master rows whose UUIDSAT is 36 characters long, the length of a
                    // hyphenated UUID, are counted.
                    SQL.AppendLine("LEN(MA.UUIDSAT) = 36 ");

                    // TipoComprobante 0 counts documents issued by the company's Rfc, and 1 counts
                    // documents received by it, excluding any it also issued. Any other value
                    // throws inside the try, so it surfaces as a GetCountImportedMetadata
                    // exception.
                    switch (TipoComprobante)
                    {
                        case 0:
                            SQL.AppendLine("AND LTRIM(RTRIM(MA.RFCEmisorSAT)) = '" + SqlText(c.Rfc) + "' ");
                            break;
                        case 1:
                            SQL.AppendLine("AND LTRIM(RTRIM(MA.RFCReceptorSAT)) = '" + SqlText(c.Rfc) + "' ");
                            SQL.AppendLine("AND LTRIM(RTRIM(MA.RFCEmisorSAT)) <> '" + SqlText(c.Rfc) + "'");
                            break;
                        default:
                            throw new Exception("Tipo de comprobante no valido.");
                    }

                    // The "s" format gives culture-independent yyyy-MM-ddTHH:mm:ss text and drops
                    // milliseconds; BETWEEN includes both ends of the range.
                    SQL.AppendLine("AND M.FechaEmision BETWEEN '" +
                                   FechaInicial.ToString("s") + "' AND '" + FechaFinal.ToString("s") + "'");

                    var Dt = SqlHelper.ExecuteDatatable(SQL.ToString(), this.ConnectionString, 999);

                    if (Dt != null && Dt.Rows.Count > 0)
                        return Convert.ToInt32(Dt.Rows[0]["REGISTROS"]);
                    else
                        return 0;
                }
            }
            catch (Exception EX)
            {
                throw new Exception("GetCountImportedMetadata: " + EX.Message);
            }
        }

        /// <summary>
        /// Static, so it needs an explicit connection string, but it still takes the shared
        /// LockObject. It marks every row with the given IdInterno as a CFDI request and sets
        /// TotalComprobantes to NumeroCFDIs, including soft-deleted rows, since there is no NUM_DOC
        /// filter. Returns 1 whenever the statement runs, however many rows changed.
        /// </summary>
        public static int UpdateTipoSolicitud(CLS_SolicitudInfo SolicitudInfo, string ConnectionString)
        {
            try
            {
                lock(LockObject)
                {
                    string _HeaderTableName = new CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);

                    if (string.IsNullOrWhiteSpace(_HeaderTableName))
                        throw new Exception("No se ha obtenido el book de encabezado");

                    // The enum member is formatted by name, so TipoSolicitud receives the text
                    // CFDI, which matches the 'CFDI' literal other queries filter on. NumeroCFDIs
                    // is written unquoted as a number.
                    SqlHelper.ExecuteNonQuery("UPDATE " + _HeaderTableName + " SET TipoSolicitud = " +
                        string.Format("'{0}', {1} = {2} WHERE {3} = '{4}'", CLS_SolicitudUsuario_Info.Tipo_Solicitud.CFDI,
                        "TotalComprobantes", SolicitudInfo.NumeroCFDIs, "IdInterno", SqlText(SolicitudInfo.IdSolicitudUsuario)),
                        ConnectionString, 999);

                    return 1;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("UpdateTipoSolicitud: " + ex.Message);
            }
        }

        /// <summary>
        /// Consulta las solicitudes de usuario con metadatos pendientes de verificar.
        /// </summary>
        public List<CLS_SolicitudUsuario_Info> GetSolicitudUsuarioMetadata(CLS_SolicitudUsuario_Info.Tipo_Solicitud requestType)
        {
            // Every exception, including the missing-header one thrown below, is caught and turned
            // into a null return, so callers must handle null as well as an empty list.
            try
            {
                lock (LockObject)
                {
                    List<CLS_SolicitudUsuario_Info> Results = new List<CLS_SolicitudUsuario_Info>();
                    if (string.IsNullOrWhiteSpace(this.HeaderTableName))
                        throw new Exception("No se encontro encabezado");
                    StringBuilder Sql = new StringBuilder();
                    Sql.AppendLine("SELECT * FROM " + this.HeaderTableName);
                    Sql.AppendLine("WHERE NUM_DOC > 0");
                    // requestType is formatted by its member name to match the stored text. SQL
                    // Server converts the 'true' and 'false' literals to bit 1 and 0 when
                    // comparing.
                    Sql.AppendLine(string.Format("AND {0} = '{1}'", "TipoSolicitud", requestType));
                    Sql.AppendLine("AND Metadatos = 'true'");
                    Sql.AppendLine("AND CheckMetadatos = 'false'");
                    Sql.AppendLine("AND idProyecto > 0");
                    Sql.AppendLine("AND EstatusSolicitud NOT IN");
                    // Four statuses are excluded: Cancelado, Descartado, InactiveContract and
                    // Suspended. The list is built in two pieces, with the first piece ending in a
                    // comma and a space.
                    Sql.Append(string.Format("({0}, {1}, ", (int)CLS_SolicitudUsuario_Info.Estatus_Solicitud.Cancelado, (int)CLS_SolicitudUsuario_Info.Estatus_Solicitud.Descartado));
                    Sql.AppendLine(string.Format("{0}, {1})", (int)CLS_SolicitudUsuario_Info.Estatus_Solicitud.InactiveContract, (int)CLS_SolicitudUsuario_Info.Estatus_Solicitud.Suspended));

                    // Higher Priority values come first, and within one priority the row with the
                    // highest NUM_DOC leads.
                    Sql.AppendLine("ORDER BY Priority DESC, NUM_DOC DESC");

                    foreach (DataRow dr in SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 999).Rows)
                    {
                        Results.Add(GetEntityObject(dr));
                    }

                    return Results;
                }
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Maps every live row of the table; an empty header name raises an exception that is
        /// rewrapped with the method name.
        /// </summary>
        public List<CLS_SolicitudUsuario_Info> GetSolicitudesUsuario()
        {
            try
            {
                lock (LockObject)
                {
                    List<CLS_SolicitudUsuario_Info> Results = new List<CLS_SolicitudUsuario_Info>();
                    if (string.IsNullOrWhiteSpace(this.HeaderTableName))
                        throw new Exception("No se encontro el encabezado del Book");

                    StringBuilder Sql = new StringBuilder();

                    Sql.AppendLine("SELECT * FROM " + this.HeaderTableName + " WHERE NUM_DOC > 0");

                    foreach (DataRow dr in SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 999).Rows)
                    {
                        Results.Add(GetEntityObject(dr));
                    }
                    return Results;
                }
            }
            catch (Exception EX)
            {
                throw new Exception("GetSolicitudesUsuario: " + EX.Message);
            }
        }

        /// <summary>
        /// Reports whether an open request already exists for the same project, TipoSolicitud,
        /// TipoComprobante and date range, where open means neither Completado nor Cancelado. On a
        /// match it writes a message with the found status name into SolicitudUsuario.Mensaje, so
        /// the argument is changed as a side effect.
        /// </summary>
        public bool VerificarExistenciaEnBaseLocal(CLS_SolicitudUsuario_Info SolicitudUsuario)
        {
            try
            {
                lock (LockObject)
                {
                    var FechaInicial = SolicitudUsuario.FechaInicial;
                    var FechaFinal = SolicitudUsuario.FechaFinal;

                    if (string.IsNullOrWhiteSpace(this.HeaderTableName))
                        throw new Exception("No se encontro encabezado");

                    StringBuilder Sql = new StringBuilder();
                    // The time of day in the arguments is ignored: FechaInicial is compared at the
                    // start of its day and FechaFinal at 23:59:59. Stored ranges match only if
                    // they were saved with those boundary times.
                    Sql.AppendLine(string.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND FechaInicial = '{1:yyyy-MM-dd 00:00:00}'",
                    this.HeaderTableName, FechaInicial));

                    Sql.AppendLine(string.Format("AND FechaFinal = '{0:yyyy-MM-dd 23:59:59}' AND TipoComprobante = '{1}'", FechaFinal,
                    (int)SolicitudUsuario.TipoComprobante));

                    Sql.AppendLine(string.Format("AND TipoSolicitud = '{0}' AND IdProyecto = {1}", SqlText(SolicitudUsuario.TipoSolicitud),
                        SolicitudUsuario.IdProject));

                    Sql.AppendLine(string.Format("AND EstatusSolicitud NOT IN ({0}, {1})", (int)CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado, (int)CLS_SolicitudUsuario_Info.Estatus_Solicitud.Cancelado));

                    DataTable Dts = SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 999);

                    if (Dts.Rows.Count >= 1)
                    {
                        // Only the first matching row's status is reported; it is read as text and
                        // converted to int before the cast.
                        var EstatusSolicitud = (CLS_SolicitudUsuario_Info.Estatus_Solicitud)Convert.ToInt32(Dts.Rows[0]["EstatusSolicitud"].ToString());

                        SolicitudUsuario.Mensaje = string.Format("La solicitud ya ha sido realizada y cuenta con el estatus {0}", EstatusSolicitud);

                        return true;
                    }

                    return false;
                }
            }
            catch (Exception EX)
            {
                throw new Exception("VerificarExistenciaEnBaseLocal: " + EX.Message);
            }
        }

        /// <summary>
        /// Consulta las solicitudes que se encuentran activas, en donde se consultarán cuantos comprobantes hay pendientes por descargar.
        /// </summary>
        public List<CLS_SolicitudUsuario_Info> GetSolicitudesUsuarioParaConteo()
        {
            // Selects live requests that asked for both CFDI and metadata, whose metadata check is
            // done but whose CFDI check and SAT request check are not, and skips Suspended ones.
            List<CLS_SolicitudUsuario_Info> Solicitudes = new List<CLS_SolicitudUsuario_Info>();

            try
            {
                lock (LockObject)
                {
                    if (string.IsNullOrWhiteSpace(this.HeaderTableName))
                        throw new Exception("No se encontro encabezado");

                    StringBuilder Sql = new StringBuilder();
                    Sql.AppendLine("SELECT * FROM " + this.HeaderTableName + " WHERE NUM_DOC > 0");
                    Sql.AppendLine("AND CFDI = 'true'");
                    Sql.AppendLine("AND Metadatos = 'true'");
                    Sql.AppendLine("AND CheckMetadatos = 'true'");
                    Sql.AppendLine("AND CheckCFDI = 'false'");
                    Sql.AppendLine("AND CheckSolicitudesSAT = 'false'");
                    Sql.AppendLine(string.Format("AND {0} <> {1}", "EstatusSolicitud", (int)CLS_SolicitudUsuario_Info.Estatus_Solicitud.Suspended));

                    foreach (DataRow dr in SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 999).Rows)
                    {
                        CLS_SolicitudUsuario_Info Solicitud = GetEntityObject(dr);
                        Solicitudes.Add(Solicitud);
                    }

                    return Solicitudes;
                }
            }
            catch (Exception Ex)
            {
                throw new Exception("GetSolicitudesUsuarioParaConteo: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Consulta las solicitudes de usuario donde todos los CFDIs ya fueron descargados.
        /// </summary>
        public List<CLS_SolicitudUsuario_Info> GetSolicitudesUsuarioParaPorcentaje(int IdProject)
        {
            // Selects live pending CFDI requests whose metadata check and SAT request check are
            // both done; the rows are not filtered by project.
            List<CLS_SolicitudUsuario_Info> Solicitudes = new List<CLS_SolicitudUsuario_Info>();

            try
            {
                lock (LockObject)
                {
                    if (string.IsNullOrWhiteSpace(this.HeaderTableName))
                        throw new Exception("No se obtuvo el encabezado del book");

                    StringBuilder Sql = new StringBuilder();
                    Sql.AppendLine("SELECT * FROM " + this.HeaderTableName + " WHERE NUM_DOC > 0");
                    Sql.AppendLine("AND CFDI = 'true'");
                    Sql.AppendLine("AND Metadatos = 'true'");
                    Sql.AppendLine("AND CheckMetadatos = 'true'");
                    Sql.AppendLine("AND CheckSolicitudesSAT = 'true'");
                    Sql.AppendLine(string.Format("AND {0} = '{1}'", "TipoSolicitud",
                        CLS_SolicitudUsuario_Info.Tipo_Solicitud.CFDI));
                    Sql.AppendLine(string.Format("AND {0} = {1}", "EstatusSolicitud",
                        (int)CLS_SolicitudUsuario_Info.Estatus_Solicitud.Pendiente));

                    System.Data.DataTable dt =
                        SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 999);

                    foreach (DataRow dr in dt.Rows)
                    {
                        CLS_SolicitudUsuario_Info Solicitud = GetEntityObject(dr);
                        // IdProject on each result is overwritten with the argument instead of
                        // being taken from the row, so every returned object carries the caller's
                        // project id.
                        Solicitud.IdProject = IdProject;
                        Solicitudes.Add(Solicitud);
                    }

                    return Solicitudes;
                }
            }
            catch (Exception Ex)
            {
                throw new Exception("GetSolicitudesUsuarioParaPorcentaje: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Joins user requests with their SATProcessRequest rows and labels each one with status
        /// text from the Estatus book of the system database, while the two request tables come
        /// from connectionString. This method does not take LockObject.
        /// </summary>
        public DataTable GetRequests(string connectionString)
        {
            try
            {
                string _HeaderTableName = new CLS_MAESTRA() { ConnectionString = connectionString }.GetHeaderTableName(BookName);
                string _HeaderTableName_SATProcessRequest = new CLS_MAESTRA() { ConnectionString = connectionString }.GetHeaderTableName("SATProcessRequest");

                // The variable holds the Estatus header table name, read through the system
                // connection. Its rows are copied into a temporary table because the join query
                // runs on a different connection.
                string AuditaNET_ConnectionString = new CLS_MAESTRA() { ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString }.GetHeaderTableName("Estatus");
                DataTable EstatusAuditaNET = SqlHelper.ExecuteDatatable("SELECT * FROM " + AuditaNET_ConnectionString + " WHERE NUM_DOC > 0", LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, 1000);
                int i = 0;

                System.Text.StringBuilder Sql = new System.Text.StringBuilder();

                Sql.AppendLine("CREATE TABLE #ESTATUSTEMP (Estatus NVARCHAR(MAX), TEstatus FLOAT)");
                Sql.AppendLine("");
                Sql.AppendLine("INSERT INTO #ESTATUSTEMP (Estatus, TEstatus) VALUES ");

                foreach (DataRow dr in EstatusAuditaNET.Rows)
                {
                    i++;

                    // The counter leaves the comma off the last VALUES row. With an empty Estatus
                    // table, nothing follows VALUES and the batch fails.
                    if (i != EstatusAuditaNET.Rows.Count)
                    {
                        Sql.AppendLine(string.Format("('{0}', {1}),", SqlText(dr["Estatus"]), dr["TEstatus"]));
                    }
                    else
                    {
                        Sql.AppendLine(string.Format("('{0}', {1})", SqlText(dr["Estatus"]), dr["TEstatus"]));
                    }
                }

                Sql.AppendLine("");
                Sql.AppendLine("SELECT");
                Sql.AppendLine("  SU.NombreProyecto,");
                Sql.AppendLine("  SU.IdInterno,");
                Sql.AppendLine("  SU.FHA_ALTA AS Fecha,");
                Sql.AppendLine("  SU.FechaInicial AS FechaInicialSU,");
                Sql.AppendLine("  SU.FechaFinal AS FechaFinalSU,");
                Sql.AppendLine("  SU.TipoComprobante,");
                Sql.AppendLine("  SU.TipoRepaso,");
                Sql.AppendLine("  SU.EstatusSolicitud,");
                Sql.AppendLine("  SS.IdSolicitud,");
                Sql.AppendLine("  SS.FechaInicial AS FechaInicialSAT,");
                Sql.AppendLine("  SS.FechaFinal AS FechaFinalSAT,");
                Sql.AppendLine("  SS.TipoSolicitud,");
                Sql.AppendLine("  ES.Estatus,");
                Sql.AppendLine("CASE SU.modoenvio");
                Sql.AppendLine("WHEN 0 THEN 'Manual'");
                Sql.AppendLine("WHEN 1 THEN 'ServerZero'");
                Sql.AppendLine("WHEN 2 THEN 'Automatico' END ModoEnvio,");
                // This label set differs from the other queries: an idrepaso of 0 is always 'Tarea
                // Diaria', whatever the send mode, and there is no historic label.
                Sql.AppendLine("CASE SU.idrepaso");
                Sql.AppendLine("WHEN 0 THEN");
                Sql.AppendLine("'Tarea Diaria'");
                Sql.AppendLine("ELSE");
                Sql.AppendLine("    CASE tiporepaso");
                Sql.AppendLine("    WHEN 0 THEN 'Repaso Semanal'");
                Sql.AppendLine("");
                Sql.AppendLine("    WHEN 1 THEN 'Repaso Mensual'");
                Sql.AppendLine("");
                Sql.AppendLine("    WHEN 2 THEN 'Repaso Especial' END");
                Sql.AppendLine("END AS TipoEjecucion");
                Sql.AppendLine("FROM " + _HeaderTableName + " AS SU");
                Sql.AppendLine("INNER JOIN " + _HeaderTableName_SATProcessRequest + " AS SS");
                Sql.AppendLine("ON SU.IdInterno = SS.IdSolicitudUsuario");
                // Both joins are inner, so requests without a SATProcessRequest row, or whose
                // EstatusAuditaNET has no matching TEstatus, are left out. Neither table is
                // filtered on NUM_DOC.
                Sql.AppendLine("INNER JOIN #ESTATUSTEMP AS ES");
                Sql.AppendLine("ON SS.EstatusAuditaNET = ES.TEstatus");
                Sql.AppendLine("");
                // The temporary table is dropped at the end of the same batch, after the SELECT
                // has produced its result.
                Sql.AppendLine("DROP TABLE #ESTATUSTEMP");

                return SqlHelper.ExecuteDatatable(Sql.ToString(), connectionString, 999);

            }
            catch (Exception EX)
            {
                throw new Exception("GetRequests: " + EX.Message, EX);
            }
        }

        /// <summary>
        /// Returns live requests whose Fecha lies in the inclusive range and whose status is not 3,
        /// with display labels. It returns an empty DataTable, never null, when nothing matches.
        /// </summary>
        public DataTable GetUserRequestByDates(DateTime StartDate, DateTime EndDate)
        {
            DataTable dataTable = new DataTable();

            try
            {
                lock (LockObject)
                {
                    StringBuilder Sql = new StringBuilder();

                    Sql.AppendLine("SELECT NUM_DOC, IdInterno, TipoComprobante, Fecha, FHA_ALTA, FechaInicial, FechaFinal, TotalComprobantes, TipoSolicitud,");
                    Sql.AppendLine("CASE modoenvio");
                    Sql.AppendLine("WHEN 0 THEN 'Manual'");
                    Sql.AppendLine("WHEN 1 THEN 'ServerZero'");
                    Sql.AppendLine("WHEN 2 THEN 'Automatico' END modoenvio,");
                    Sql.AppendLine("PorcentajeDescarga, EstatusSolicitud, Mensaje, idProyecto, NombreProyecto,");
                    Sql.AppendLine("CASE");
                    Sql.AppendLine("WHEN idrepaso=0 AND modoenvio>0  THEN");
                    Sql.AppendLine("'Tarea Diaria'");
                    Sql.AppendLine("WHEN idrepaso=0 AND modoenvio=0  THEN");
                    Sql.AppendLine("'Envio Solicitud'");
                    Sql.AppendLine("ELSE");
                    Sql.AppendLine("    CASE tiporepaso");
                    Sql.AppendLine("    WHEN 0 THEN 'Repaso Semanal'");
                    Sql.AppendLine("");
                    Sql.AppendLine("    WHEN 1 THEN 'Repaso Mensual'");
                    Sql.AppendLine("");
                    Sql.AppendLine("    WHEN 2 THEN 'Repaso Especial' END");
                    Sql.AppendLine("END");
                    Sql.AppendLine("tipoejecucion");
                    Sql.AppendLine("FROM " + this.HeaderTableName + " WHERE NUM_DOC > 0 AND Fecha");
                    // The interpolated formats write full timestamps with a fixed .000 millisecond
                    // part, so a row stamped a few milliseconds after EndDate's second falls
                    // outside the range.
                    Sql.AppendLine(
                        $"BETWEEN '{StartDate:yyyy-MM-dd HH:mm:ss.000}' AND '{EndDate:yyyy-MM-dd HH:mm:ss.000}' AND ESTATUSSOLICITUD <> 3");

                    DataTable dt = SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 999);

                    if (dt != null && dt.Rows.Count > 0)
                        dataTable = dt;

                    return dataTable;
                }
            }
            catch (Exception EX)
            {
                throw new Exception("GetUserRequestByDates: " + EX.Message, EX);
            }
        }

        /// <summary>
        /// A projectId of 0 returns every live request that has a project, and a positive value
        /// narrows the results to that project. Descartado and InactiveContract rows are left out,
        /// while Completado and Cancelado rows stay.
        /// </summary>
        public List<CLS_SolicitudUsuario_Info> GetAllUserRequest(int projectId = 0)
        {
            var results = new List<CLS_SolicitudUsuario_Info>();

            try
            {
                lock (LockObject)
                {
                    StringBuilder Sql = new StringBuilder();
                    Sql.AppendLine("SELECT * FROM " + this.HeaderTableName + " WHERE NUM_DOC > 0 AND");
                    Sql.AppendLine("idProyecto > 0");

                    if (projectId > 0)
                        Sql.AppendLine(string.Format("AND {0} = {1}", "idProyecto", projectId));

                    Sql.AppendLine("AND EstatusSolicitud NOT IN");
                    Sql.AppendLine(string.Format("({0}, {1})", (int)CLS_SolicitudUsuario_Info.Estatus_Solicitud.Descartado,
                      (int)CLS_SolicitudUsuario_Info.Estatus_Solicitud.InactiveContract));

                    System.Data.DataTable dt = SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 999);
                    foreach (DataRow dr in dt.Rows)
                    {
                        results.Add(GetEntityObject(dr));
                    }

                    return results;
                }
            }
            catch (Exception EX)
            {
                throw new Exception("GetAllUserRequest: " + EX.Message, EX);
            }
        }

        //Obtener todas las solicitudes de CFDI excepto las completadas, descartadas y con contrato inactivo.
        public List<CLS_SolicitudUsuario_Info> GetAllUserRequestWithoutCompleted(int projectId = 0)
        {
            // Each appended condition ends with AND and the status list closes the clause, so the
            // optional project filter can be inserted without breaking the chain.
            var results = new List<CLS_SolicitudUsuario_Info>();

            try
            {
                lock (LockObject)
                {
                    StringBuilder Sql = new StringBuilder();
                    Sql.AppendLine("SELECT * FROM " + this.HeaderTableName + " WHERE NUM_DOC > 0 AND");
                    Sql.AppendLine("idProyecto > 0 AND");

                    if (projectId > 0)
                        Sql.AppendLine(string.Format("{0} = {1} AND", "idProyecto", projectId));

                    Sql.AppendLine("TipoSolicitud = 'CFDI' AND"); //Solo solicitudes de CFDIs (Excluye Metadatos).
                    Sql.AppendLine(string.Format("{0} NOT IN ({1},", "EstatusSolicitud", (int)CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado));
                    Sql.AppendLine(string.Format("{0}, {1})", (int)CLS_SolicitudUsuario_Info.Estatus_Solicitud.Descartado,
                      (int)CLS_SolicitudUsuario_Info.Estatus_Solicitud.InactiveContract));

                    System.Data.DataTable dt = SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 999);
                    foreach (DataRow dr in dt.Rows)
                    {
                        results.Add(GetEntityObject(dr));
                    }

                    return results;
                }
            }
            catch (Exception EX)
            {
                throw new Exception("GetAllUserRequestWithoutCompleted: " + EX.Message, EX);
            }
        }

        /// <summary>
        /// Looks for a live request with the same date range, TipoComprobante and project that is
        /// not Completado; Cancelado requests still count as matches. A positive AnalysisID also
        /// requires a historic row with that AnalysisID, and a positive IdRepaso requires a check
        /// row with that IdRepaso. Unlike VerificarExistenciaEnBaseLocal, it ignores TipoSolicitud
        /// and leaves the argument unchanged.
        /// </summary>
        public bool VerifyIfUserRequestAlreadyExist(CLS_SolicitudUsuario_Info userRequest)
        {
            try
            {
                lock (LockObject)
                {
                    StringBuilder Sql = new StringBuilder();
                    Sql.AppendLine("SELECT * FROM " + this.HeaderTableName + " WHERE");
                    // As in VerificarExistenciaEnBaseLocal, only the date parts of the arguments
                    // are used, fixed to the start and end of the day.
                    Sql.AppendLine(string.Format("{0} = '{1:yyyy-MM-dd 00:00:00}' AND", "FechaInicial", userRequest.FechaInicial));
                    Sql.AppendLine(string.Format("{0} = '{1:yyyy-MM-dd 23:59:59}' AND", "FechaFinal", userRequest.FechaFinal));
                    Sql.AppendLine(string.Format("{0} = {1} AND", "TipoComprobante", (int)userRequest.TipoComprobante));
                    Sql.AppendLine(string.Format("{0} <> {1} AND", "EstatusSolicitud", (int)CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado));
                    Sql.AppendLine(string.Format("{0} = {1} AND", "idProyecto", userRequest.IdProject));
                    if (userRequest.AnalysisID > 0)
                    {
                        Sql.AppendLine(string.Format("{0} = 1 AND", "IsAHistoric"));
                        Sql.AppendLine(string.Format("{0} = {1} AND", "AnalysisID", userRequest.AnalysisID));
                    }

                    if (userRequest.IdRepaso > 0)
                    {
                        Sql.AppendLine(string.Format("{0} = 1 AND", "IsACheck"));
                        Sql.AppendLine(string.Format("{0} = {1} AND", "IdRepaso", userRequest.IdRepaso));
                    }

                    // Every condition above ends with AND, and this final test closes the chain
                    // whichever optional blocks were added.
                    Sql.AppendLine("NUM_DOC > 0");

                    System.Data.DataTable dt = SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 900);
                    return dt.Rows.Count > 0;
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Returns live historic requests of one project and analysis whose FechaInicial falls in
        /// the given year and month; the end date is not checked.
        /// </summary>
        public List<CLS_SolicitudUsuario_Info> GetHistoricalUserRequests(int analysisId, int projectId, int year, int month)
        {
            try
            {
                lock (LockObject)
                {
                    List<CLS_SolicitudUsuario_Info> results = new List<CLS_SolicitudUsuario_Info>();

                    StringBuilder Sql = new StringBuilder();
                    Sql.AppendLine("SELECT * FROM " + this.HeaderTableName + " WHERE");
                    Sql.AppendLine(string.Format("{0} = {1} AND", "idProyecto", projectId));
                    Sql.AppendLine(string.Format("IsAHistoric = 1 AND"));
                    Sql.AppendLine(string.Format("{0} = {1} AND", "AnalysisID", analysisId));
                    Sql.AppendLine(string.Format("YEAR({0}) = {1} AND", "FechaInicial", year));
                    Sql.AppendLine(string.Format("MONTH({0}) = {1} AND", "FechaInicial", month));
                    Sql.AppendLine("NUM_DOC > 0");


                    foreach (DataRow dr in SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 900).Rows)
                    {
                        results.Add(GetEntityObject(dr));
                    }

                    return results;
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Returns the first live request whose ParentUserRequest equals parentId, or null when
        /// there is none; ISNULL lets rows with a NULL parent take part in the comparison as text.
        /// </summary>
        public CLS_SolicitudUsuario_Info GetUserRequestByParent(string parentId)
        {
            try
            {
                lock (LockObject)
                {
                    List<CLS_SolicitudUsuario_Info> results = new List<CLS_SolicitudUsuario_Info>();

                    StringBuilder Sql = new StringBuilder();
                    Sql.AppendLine("SELECT * FROM " + this.HeaderTableName + " WHERE");
                    Sql.AppendLine(string.Format("ISNULL(ParentUserRequest, '') = '{0}' AND", SqlText(parentId)));
                    Sql.AppendLine("NUM_DOC > 0");

                    var dt = SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 900);

                    return dt.Rows.Count > 0 ? GetEntityObject(dt.Rows[0]) : null;
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Returns live requests that share the argument's ScheduledDocumentID, optionally
        /// excluding the argument itself by IdInterno. Unlike the int overload, it does not require
        /// IsScheduled.
        /// </summary>
        public List<CLS_SolicitudUsuario_Info> GetUserRequestsBySheduledDocument(
            CLS_SolicitudUsuario_Info userRequest, bool excludeCurrentRequest)
        {
            try
            {
                lock (LockObject)
                {
                    List<CLS_SolicitudUsuario_Info> results = new List<CLS_SolicitudUsuario_Info>();

                    StringBuilder Sql = new StringBuilder();
                    Sql.AppendLine("SELECT * FROM " + this.HeaderTableName + " WHERE");
                    Sql.AppendLine(string.Format("{0} = {1} AND", "ScheduledDocumentID",
                        userRequest.ScheduledDocumentID));

                    if (excludeCurrentRequest)
                        Sql.AppendLine("IdInterno <> '" + SqlText(userRequest.IdInterno) + "' AND");

                    Sql.AppendLine("NUM_DOC > 0");

                    foreach (DataRow dr in SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 900).Rows)
                    {
                        results.Add(GetEntityObject(dr));
                    }

                    return results;
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Returns every live request whose status is InactiveContract.
        /// </summary>
        public List<CLS_SolicitudUsuario_Info> GetRescheduledUserRequests()
        {
            try
            {
                lock (LockObject)
                {
                    List<CLS_SolicitudUsuario_Info> results = new List<CLS_SolicitudUsuario_Info>();

                    StringBuilder Sql = new StringBuilder();
                    Sql.AppendLine("SELECT * FROM " + this.HeaderTableName + " WHERE");
                    Sql.AppendLine(string.Format("{0} = {1} AND", "EstatusSolicitud",
                        (int)CLS_SolicitudUsuario_Info.Estatus_Solicitud.InactiveContract));
                    Sql.AppendLine("NUM_DOC > 0");

                    foreach (DataRow dr in SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 900).Rows)
                    {
                        results.Add(GetEntityObject(dr));
                    }

                    return results;
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Returns the live requests flagged IsScheduled that belong to the given scheduled
        /// document.
        /// </summary>
        public List<CLS_SolicitudUsuario_Info> GetUserRequestsBySheduledDocument(int documentId)
        {
            try
            {
                lock (LockObject)
                {
                    List<CLS_SolicitudUsuario_Info> results = new List<CLS_SolicitudUsuario_Info>();

                    StringBuilder Sql = new StringBuilder();
                    Sql.AppendLine("SELECT * FROM " + this.HeaderTableName + " WHERE");
                    Sql.AppendLine("IsScheduled = 1 AND");
                    Sql.AppendLine(string.Format("{0} = {1} AND", "ScheduledDocumentID", documentId));
                    Sql.AppendLine("NUM_DOC > 0");

                    foreach (DataRow dr in SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 900).Rows)
                    {
                        results.Add(GetEntityObject(dr));
                    }

                    return results;
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Finds the first live CFDI request of a scheduled document with the given TipoComprobante
        /// and exactly matching start and end timestamps, or null when there is none. The literals
        /// carry whole seconds, so stored values with a millisecond part do not match.
        /// </summary>
        public CLS_SolicitudUsuario_Info GetUserRequestsByFilter(int scheduledDocumentId,
            CLS_SolicitudUsuario_Info.Tipo_Comprobante invoiceType, DateTime startDate, DateTime endDate)
        {
            try
            {
                lock (LockObject)
                {
                    StringBuilder Sql = new StringBuilder();
                    Sql.AppendLine("SELECT * FROM " + this.HeaderTableName + " WHERE");
                    Sql.AppendLine(string.Format("{0} = {1} AND", "ScheduledDocumentID", scheduledDocumentId));
                    Sql.AppendLine("TipoSolicitud = 'CFDI' AND");
                    Sql.AppendLine(string.Format("{0} = {1} AND", "TipoComprobante", (int)invoiceType));
                    Sql.AppendLine(string.Format("{0} = '{1:yyyy-MM-dd HH:mm:ss}' AND", "FechaInicial", startDate));
                    Sql.AppendLine(string.Format("{0} = '{1:yyyy-MM-dd HH:mm:ss}' AND", "FechaFinal", endDate));
                    Sql.AppendLine("NUM_DOC > 0");

                    var dt = SqlHelper.ExecuteDatatable(Sql.ToString(), this.ConnectionString, 900);

                    return dt.Rows.Count > 0 ? GetEntityObject(dt.Rows[0]) : null;
                }
            }
            catch (Exception EX)
            {
                throw new Exception("GetUserRequestsByFilter: " + EX.Message, EX);
            }
        }

        /// <summary>
        /// Escapa las comillas simples de un valor que se incluye como literal de texto en una consulta.
        /// </summary>
        private static string SqlText(object value)
        {
            // Non-string values are formatted with the current culture before quotes are doubled;
            // for example, a'b becomes a''b, which SQL Server reads back as a'b inside a quoted
            // literal.
            return Convert.ToString(value, CultureInfo.CurrentCulture).Replace("'", "''");
        }

        /// <summary>
        /// Conserva solo los caracteres válidos de una lista de identificadores numéricos separados por comas.
        /// </summary>
        private static string SqlIdList(string value)
        {
            // A null input is treated as empty. Only the character set is checked, not the
            // structure, so "1,,2" passes unchanged.
            return new string((value ?? string.Empty).Where(ch => char.IsDigit(ch) || ch == ',' || ch == '-' || char.IsWhiteSpace(ch)).ToArray());
        }
    }
}
