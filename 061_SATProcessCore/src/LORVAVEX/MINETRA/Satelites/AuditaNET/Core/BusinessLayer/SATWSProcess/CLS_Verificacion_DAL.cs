/*
 * Reads and writes SAT request verification records in the eBook SATProcessVerification: one
 * header row per request, plus detail rows for its packages, both keyed by NUM_DOC. The
 * constructor resolves the header and detail table names through CLS_MAESTRA once, and later reads
 * build SQL against those names. Insert and Update flatten an entity into field-value lists and
 * hand them to the eBook InsertinBook and UpdateinBook functions. GetEntityObject turns a header
 * row back into an entity, then GetDetails and GetDetailObject load its packages. Public methods
 * other than the constructor rewrap errors with their own prefix, except AlterFieldsBySQL, which
 * discards them.
 */
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.EVRERA;
using Ionic.Zip;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    internal class CLS_Verificacion_DAL
    {

        /// <summary>
        /// Must stay equal to the business layer's BookName. It selects the table names and is the
        /// book passed to InsertinBook and UpdateinBook.
        /// </summary>
        public const string BookName = "SATProcessVerification";
        /// <summary>
        /// Maps the book name to its table names during construction.
        /// </summary>
        public CLS_MAESTRA MaestraDAL;
        /// <summary>
        /// Resolved once at construction; when empty, the header lookups below throw instead of
        /// querying.
        /// </summary>
        string HeaderTableName;
        /// <summary>
        /// When empty, GetDetails returns null rather than throwing.
        /// </summary>
        string DetailTableName;
        public string ConnectionString { get; set; }

        /// <summary>
        /// A blank argument uses GLOBAL.CONFIG.SystemConnectionString for the SQL calls and a
        /// CLS_MAESTRA built without an explicit connection string. Otherwise both use the given
        /// string.
        /// </summary>
        public CLS_Verificacion_DAL(string ConnectionString = "")
        {
            if (!string.IsNullOrWhiteSpace(ConnectionString))
            {
                this.ConnectionString = ConnectionString;
                this.MaestraDAL = new CLS_MAESTRA()
                {
                    ConnectionString = ConnectionString
                };
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                DetailTableName = MaestraDAL.GetDetailTableName(BookName);
            }
            else
            {
                this.ConnectionString = GLOBAL.CONFIG.SystemConnectionString;
                this.MaestraDAL = new CLS_MAESTRA();
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                DetailTableName = MaestraDAL.GetDetailTableName(BookName);
            }
        }

        /// <summary>
        /// Builds the nine header values under the same column names as the template, plus one
        /// detail row per package, and returns the value from InsertinBook.
        /// </summary>
        public int Insert(CLS_VerificacionInfo VerificacionInfo)
        {
            var result = 0;
            try
            {
                if (VerificacionInfo != null)
                {
                    List<CLS_FieldValues> HeadFieldsList = new List<CLS_FieldValues>();
                    HeadFieldsList.Add(new CLS_FieldValues("IdSolicitud", VerificacionInfo.IdSolicitud, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    HeadFieldsList.Add(new CLS_FieldValues("RFCSolicitante", VerificacionInfo.RFCSolicitante, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    HeadFieldsList.Add(new CLS_FieldValues("IdsPaquete", VerificacionInfo.IdsPaquete, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    // Numbers are passed as strings; for example, 12 CFDIs becomes "12".
                    HeadFieldsList.Add(new CLS_FieldValues("NumeroCFDIs", VerificacionInfo.NumeroCFDIs.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    HeadFieldsList.Add(new CLS_FieldValues("EstadoSolicitud", VerificacionInfo.EstadoSolicitud, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    HeadFieldsList.Add(new CLS_FieldValues("CodigoEstadoSolicitud", VerificacionInfo.CodigoEstadoSolicitud, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    HeadFieldsList.Add(new CLS_FieldValues("CodEstatus", VerificacionInfo.CodEstatus, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    // Mensaje goes through Funciones.StringLimit with limit 1000 and suffix ...,
                    // matching the template's 1000-character length.
                    HeadFieldsList.Add(new CLS_FieldValues("Mensaje", Funciones.StringLimit(VerificacionInfo.Mensaje, 1000, "..."), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    // The entity's Status is written under the EstatusAuditaNET column.
                    HeadFieldsList.Add(new CLS_FieldValues("EstatusAuditaNET", VerificacionInfo.Status.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));

                    List<List<CLS_FieldValues>> DetailFieldsList = new List<List<CLS_FieldValues>>();
                    if (VerificacionInfo.Paquetes != null)
                    {
                        foreach (CLS_PaqueteInfo paquete in VerificacionInfo.Paquetes)
                        {
                            List<CLS_FieldValues> Row = new List<CLS_FieldValues>();
                            Row.Add(new CLS_FieldValues("IdPaquete", paquete.IdPaquete, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                            // The boolean becomes 1 or 0 for the SINO field.
                            Row.Add(new CLS_FieldValues("Downloaded", (paquete.Downloaded ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.SiNo));
                            Row.Add(new CLS_FieldValues("Message", paquete.Message?.Trim(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                            DetailFieldsList.Add(Row);
                        }
                    }
                    else
                    {
                        // With no package list, null rather than an empty list is handed to the
                        // eBook function.
                        DetailFieldsList = null;
                    }

                    // Save and SaveVerificacionInfo return this result to their callers unchanged.
                    result = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, HeadFieldsList, DetailFieldsList, this.ConnectionString);
                }
                else
                {
                    throw new Exception("No se recibio parametro para agregar.");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Insert: {0}", ex.Message));
            }
            return result;
        }

        /// <summary>
        /// Builds the same header and detail lists as Insert, but calls UpdateinBook with
        /// VerificacionInfo.Id to name the entry being changed.
        /// </summary>
        public int Update(CLS_VerificacionInfo VerificacionInfo)
        {
            var result = 0;
            try
            {
                if (VerificacionInfo != null)
                {

                    List<CLS_FieldValues> HeadFieldsList = new List<CLS_FieldValues>();
                    HeadFieldsList.Add(new CLS_FieldValues("IdSolicitud", VerificacionInfo.IdSolicitud, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    HeadFieldsList.Add(new CLS_FieldValues("RFCSolicitante", VerificacionInfo.RFCSolicitante, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    HeadFieldsList.Add(new CLS_FieldValues("IdsPaquete", VerificacionInfo.IdsPaquete, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    HeadFieldsList.Add(new CLS_FieldValues("NumeroCFDIs", VerificacionInfo.NumeroCFDIs.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    HeadFieldsList.Add(new CLS_FieldValues("EstadoSolicitud", VerificacionInfo.EstadoSolicitud, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    HeadFieldsList.Add(new CLS_FieldValues("CodigoEstadoSolicitud", VerificacionInfo.CodigoEstadoSolicitud, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    HeadFieldsList.Add(new CLS_FieldValues("CodEstatus", VerificacionInfo.CodEstatus, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    HeadFieldsList.Add(new CLS_FieldValues("Mensaje", Funciones.StringLimit(VerificacionInfo.Mensaje, 1000, "..."), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    HeadFieldsList.Add(new CLS_FieldValues("EstatusAuditaNET", VerificacionInfo.Status.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));

                    List<List<CLS_FieldValues>> DetailFieldsList = new List<List<CLS_FieldValues>>();
                    if (VerificacionInfo.Paquetes != null)
                    {
                        foreach (CLS_PaqueteInfo paquete in VerificacionInfo.Paquetes)
                        {
                            List<CLS_FieldValues> Row = new List<CLS_FieldValues>();
                            Row.Add(new CLS_FieldValues("IdPaquete", paquete.IdPaquete, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                            Row.Add(new CLS_FieldValues("Downloaded", (paquete.Downloaded ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.SiNo));
                            Row.Add(new CLS_FieldValues("Message", paquete.Message?.Trim(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                            DetailFieldsList.Add(Row);
                        }
                    }
                    else
                    {
                        // As in Insert, a missing package list is passed as null.
                        DetailFieldsList = null;
                    }

                    result = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, HeadFieldsList, DetailFieldsList, VerificacionInfo.Id, this.ConnectionString);
                }
                else
                {
                    throw new Exception("No se recibio parametro para agregar.");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Update: {0}", ex.Message));
            }
            return result;
        }

        /// <summary>
        /// Looks up the header row whose NUM_DOC equals Id. Only the first row is used, and null is
        /// returned when none matches.
        /// </summary>
        public CLS_VerificacionInfo GetEntityObject(long Id)
        {
            try
            {
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Id is a long formatted straight into the query, so no quoting is involved.
                    var dt = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", HeaderTableName, Id), this.ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                        return GetEntityObject(dt.Rows[0]);
                    else
                        return null;
                }
                else
                {
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Maps header columns onto a new entity, parsing numeric columns with int.Parse. When
        /// NUM_DOC is above zero, packages are loaded with a second query; otherwise Paquetes is
        /// left unset.
        /// </summary>
        public CLS_VerificacionInfo GetEntityObject(DataRow Row)
        {
            try
            {
                if (Row != null)
                {
                    CLS_VerificacionInfo Verificacion = new CLS_VerificacionInfo();
                    if (Row["NUM_DOC"] != null) { Verificacion.Id = int.Parse(Row["NUM_DOC"].ToString()); }
                    if (Row["IdSolicitud"] != null) { Verificacion.IdSolicitud = Row["IdSolicitud"].ToString(); }
                    if (Row["RFCSolicitante"] != null) { Verificacion.RFCSolicitante = Row["RFCSolicitante"].ToString(); }
                    if (Row["IdsPaquete"] != null) { Verificacion.IdsPaquete = Row["IdsPaquete"].ToString(); }
                    if (Row["NumeroCFDIs"] != null) { Verificacion.NumeroCFDIs = int.Parse(Row["NumeroCFDIs"].ToString()); }
                    if (Row["EstadoSolicitud"] != null) { Verificacion.EstadoSolicitud = Row["EstadoSolicitud"].ToString(); }
                    if (Row["CodigoEstadoSolicitud"] != null) { Verificacion.CodigoEstadoSolicitud = Row["CodigoEstadoSolicitud"].ToString(); }
                    if (Row["CodEstatus"] != null) { Verificacion.CodEstatus = Row["CodEstatus"].ToString(); }
                    if (Row["Mensaje"] != null) { Verificacion.Mensaje = Row["Mensaje"].ToString(); }
                    if (Row["EstatusAuditaNET"] != null) { Verificacion.Status = int.Parse(Row["EstatusAuditaNET"].ToString()); }

                    if (Verificacion.Id > 0)
                    {
                        Verificacion.Paquetes = GetDetails(Verificacion.Id);
                    }
                    return Verificacion;
                }
                else
                {
                    throw new Exception("No se recibio renglon para iniciar objecto");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Returns every detail row for the header Id as IPaquete items. It returns null, never an
        /// empty list, both when the detail table name is empty and when no rows exist.
        /// </summary>
        private List<ConnectorSATCore.EntityObjects.Interfaces.IPaquete> GetDetails(long Id)
        {
            try
            {
                if (!string.IsNullOrEmpty(DetailTableName))
                {
                    List<ConnectorSATCore.EntityObjects.Interfaces.IPaquete> Paquetes = null;
                    var dt = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", DetailTableName, Id), this.ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        Paquetes = new List<ConnectorSATCore.EntityObjects.Interfaces.IPaquete>();
                        foreach (DataRow rw in dt.Rows)
                        {
                            Paquetes.Add((ConnectorSATCore.EntityObjects.Interfaces.IPaquete)GetDetailObject(rw));
                        }
                        return Paquetes;
                    }
                    return null;
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// DBNull columns become an empty string or false; otherwise Downloaded is read through
        /// Convert.ToBoolean on its string form.
        /// </summary>
        private CLS_PaqueteInfo GetDetailObject(DataRow rw)
        {
            try
            {
                CLS_PaqueteInfo Paquetes = new CLS_PaqueteInfo
                {
                    IdPaquete = rw["IdPaquete"] != DBNull.Value ? rw["IdPaquete"].ToString() : string.Empty,
                    Message = rw["Message"] != DBNull.Value ? rw["Message"].ToString() : string.Empty,
                    Downloaded = rw["Downloaded"] != DBNull.Value ? Convert.ToBoolean(rw["Downloaded"].ToString()) : false
                };
                return Paquetes;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// filter is inserted verbatim after WHERE NUM_DOC&gt;0 AND, so it must be a complete SQL
        /// condition with its own quoting. Only the first matching row is returned.
        /// </summary>
        public CLS_VerificacionInfo GetEntityObjectByFilter(string filter)
        {
            try
            {
                if (string.IsNullOrEmpty(filter))
                {
                    return null;
                }
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // NUM_DOC>0 leaves out rows whose document number is zero or negative.
                    var dt = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC>0 AND {1}", HeaderTableName, filter), this.ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                        return GetEntityObject(dt.Rows[0]);
                    else
                        return null;
                }
                else
                {
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }

        public CLS_VerificacionInfo GetVerificacionbyIdSolicitudSAT(string IdSolicitudSAT)
        {
            try
            {
                // This lookup checks for a blank or whitespace table name, not just an empty one,
                // before building SQL.
                if (string.IsNullOrWhiteSpace(this.HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado");
                }

                // Quotes are doubled inside the literal, and a null IdSolicitudSAT produces
                // IdSolicitud = ''. Only the first matching row is turned into an entity.
                var DT = SqlHelper.ExecuteDatatable("SELECT * FROM " + this.HeaderTableName + " WHERE NUM_DOC > 0 AND IdSolicitud = '" + IdSolicitudSAT?.Replace("'", "''") + "'", this.ConnectionString);
                if (DT.Rows.Count == 0)
                {
                    return null;
                }

                return this.GetEntityObject(DT.Rows[0]);
            }
            catch (Exception ex)
            {
                // Unlike the other wrappers, this one keeps the original exception as
                // InnerException.
                throw new Exception("GetVerificacionbyIdSolicitudSAT: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Reads the IdsPaquete column length for the header table from INFORMATION_SCHEMA and
        /// alters the column to NVARCHAR(4000) only when the length is below 4000. Repeated calls
        /// therefore leave an already widened column unchanged, and any error is discarded.
        /// </summary>
        public void AlterFieldsBySQL()
        {
            try
            {
                SqlHelper.ExecuteNonQuery(string.Format("if ((select top 1 CHARACTER_MAXIMUM_LENGTH from INFORMATION_SCHEMA.COLUMNS where (table_name = '{0}')and(column_name = '{1}')) < 4000) BEGIN ALTER TABLE {0} ALTER COLUMN {1} NVARCHAR(4000) END", HeaderTableName, "IdsPaquete"), this.ConnectionString);
            }
            catch (Exception)
            {

            }
        }
    }
}
