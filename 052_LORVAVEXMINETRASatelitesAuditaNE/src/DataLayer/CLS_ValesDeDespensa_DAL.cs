using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Vales de despensa DAL
    /// </summary>
    public class CLS_ValesDeDespensa_DAL
    {
        /// <summary>
        /// LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA variable como interfaz de acceso a la maestra e hijos
        /// </summary>
        private CLS_MAESTRA MaestraDal;
        /// <summary>
        /// Nombre del libro
        /// </summary>
        public const string BookName = "ValesDeDespensaSAT";
        /// <summary>
        /// Cadena de conexión
        /// </summary>
        public string ConnectionString { get; set; }

        /// <summary>
        /// Nombre de la tabla de la maestra
        /// </summary>
        public string HeaderTableName = string.Empty;
        /// <summary>
        /// Nombre de la tabla de la data
        /// </summary>
        public string DetailTableName = string.Empty;

        /// <summary>
        /// Constructor
        /// </summary>
        public CLS_ValesDeDespensa_DAL()
        {
            // Table names are resolved once here; without a configured connection string both stay
            // empty and every read, insert and update returns null or 0.
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                this.ConnectionString = CONFIG.SystemConnectionString;
                MaestraDal = new CLS_MAESTRA()
                {
                    ConnectionString = ConnectionString
                };
                HeaderTableName = this.MaestraDal.GetHeaderTableName(CLS_ValesDeDespensa_DAL.BookName);
                DetailTableName = this.MaestraDal.GetDetailTableName(CLS_ValesDeDespensa_DAL.BookName);
            }
        }

        /// <summary>
        /// Retorna una entidad de vales de despensa en base a su identificador.
        /// </summary>
        /// <param name="Id">Identificador único de la entidad de vales de despensa (NUM_DOC)</param>
        /// <returns>
        /// Retorna una entidad de vales de despensa en base a su identificador.
        /// </returns>
        public CLS_ValesDeDespensa_Info GetEntityObject(int Id)
        {
            // A header name that could not be resolved is treated as "not found" and gives null,
            // not an exception.
            if (!string.IsNullOrEmpty(HeaderTableName))
            {
                DataTable dtReaded = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC = {1};", HeaderTableName, Id), this.ConnectionString);

                if (dtReaded != null && dtReaded.Rows.Count > 0)
                {
                    return GetEntityObject(dtReaded.Rows[0]);
                }
            }
            return null;
        }

        /// <summary>
        /// Obtiene la entidad de vales de despensa a partir del registro de una tabla
        /// </summary>
        /// <param name="row">Registro</param>
        /// <returns>Retorna objeto de tipo vales de despensa</returns>
        private CLS_ValesDeDespensa_Info GetEntityObject(DataRow row)
        {
            if (row != null)
            {
                CLS_ValesDeDespensa_Info ValesDeDespensaInfo = new CLS_ValesDeDespensa_Info();

                // Each column is copied only when it is not NULL, so missing values keep the
                // entity's defaults.
                if (row["NUM_DOC"] != DBNull.Value) { ValesDeDespensaInfo.Id = Convert.ToInt32(row["NUM_DOC"]); }
                if (row["versionSAT"] != DBNull.Value) { ValesDeDespensaInfo.version = Convert.ToDouble(row["versionSAT"]); }
                if (row["tipoOperacionSAT"] != DBNull.Value) { ValesDeDespensaInfo.tipoOperacion = row["tipoOperacionSAT"].ToString(); }
                if (row["registroPatronalSAT"] != DBNull.Value) { ValesDeDespensaInfo.registroPatronal = row["registroPatronalSAT"].ToString(); }
                if (row["numeroDeCuentaSAT"] != DBNull.Value) { ValesDeDespensaInfo.numeroDeCuenta = row["numeroDeCuentaSAT"].ToString(); }
                if (row["totalSAT"] != DBNull.Value) { ValesDeDespensaInfo.total = Convert.ToDouble(row["totalSAT"]); }
                if (row["UUIDSAT"] != DBNull.Value) { ValesDeDespensaInfo.UUID = row["UUIDSAT"].ToString(); }

                // Details are loaded only for positive ids; a soft-deleted record has a negative
                // NUM_DOC and gets no details.
                if (ValesDeDespensaInfo.Id > 0)
                {
                    ValesDeDespensaInfo.Detalles = GetDetalle(ValesDeDespensaInfo.Id);
                }

                return ValesDeDespensaInfo;
            }
            // The text passed here becomes the parameter name of the exception, not its message.
            throw new ArgumentNullException("El Valor del registro especificado está vacio.");
        }

        /// <summary>
        /// Inserta un registro de la entidad de vales de despensa
        /// </summary>
        /// <param name="ValesDeDespensa">Entidad con los datos a insertar</param>
        /// <returns>Retorna el NUM_DOC que se generó con la transacción.</returns>
        public int Insert(CLS_ValesDeDespensa_Info ValesDeDespensa)
        {
            try
            {
                if (ValesDeDespensa != null)
                {
                    List<CLS_FieldValues> Fields = new List<CLS_FieldValues>();
                    // Numbers and dates are sent as text from ToString, which follows the current
                    // culture, e.g. 12.5 becomes "12,5" under a comma-decimal culture.
                    Fields.Add(new CLS_FieldValues("versionSAT", ValesDeDespensa.version.ToString().Trim(), ModEnums.FieldType.DOUBLE));
                    Fields.Add(new CLS_FieldValues("tipoOperacionSAT", ValesDeDespensa.tipoOperacion, ModEnums.FieldType.Text));
                    Fields.Add(new CLS_FieldValues("registroPatronalSAT", ValesDeDespensa.registroPatronal, ModEnums.FieldType.Text));
                    Fields.Add(new CLS_FieldValues("numeroDeCuentaSAT", ValesDeDespensa.numeroDeCuenta, ModEnums.FieldType.Text));
                    Fields.Add(new CLS_FieldValues("totalSAT", ValesDeDespensa.total.ToString().Trim(), ModEnums.FieldType.DOUBLE));
                    Fields.Add(new CLS_FieldValues("UUIDSAT", ValesDeDespensa.UUID, ModEnums.FieldType.Text));

                    List<List<CLS_FieldValues>> _child = new List<List<CLS_FieldValues>>();
                    // Detalles must not be null, or the loop throws and the error is rethrown.
                    foreach (CLS_ValesDeDespensaDET_Info item in ValesDeDespensa.Detalles)
                    {
                        List<CLS_FieldValues> Child_Fields = new List<CLS_FieldValues>();
                        Child_Fields.Add(new CLS_FieldValues("identificadorSAT", item.identificador, ModEnums.FieldType.Text));
                        Child_Fields.Add(new CLS_FieldValues("fechaSAT", item.fecha.ToString().Trim(), ModEnums.FieldType.Date));
                        Child_Fields.Add(new CLS_FieldValues("rfcSAT", item.rfc, ModEnums.FieldType.Text));
                        Child_Fields.Add(new CLS_FieldValues("curpSAT", item.curp, ModEnums.FieldType.Text));
                        Child_Fields.Add(new CLS_FieldValues("nombreSAT", item.nombre, ModEnums.FieldType.Text));
                        Child_Fields.Add(new CLS_FieldValues("numSeguridadSocialSAT", item.numSeguridadSocial, ModEnums.FieldType.Text));
                        Child_Fields.Add(new CLS_FieldValues("importeSAT", item.importe.ToString().Trim(), ModEnums.FieldType.DOUBLE));

                        _child.Add(Child_Fields);
                    }
                    // Returns 0 when the entity is null or the header table is unknown, so 0 means
                    // nothing was written.
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        return Functions.InsertinBook(BookName, Fields, _child, ConnectionString);
                    }
                }
            }
            catch (Exception)
            {
                throw;
            }
            return 0;
        }

        /// <summary>
        /// Actualiza un registro de la entidad de vales de despensa
        /// </summary>
        /// <param name="ValesDeDespensa">Entidad de vales de despensa con los datos a actualizar</param>
        /// <returns>Retorna 1 si no hubo errores.</returns>
        public int Update(CLS_ValesDeDespensa_Info ValesDeDespensa)
        {
            try
            {
                if (ValesDeDespensa != null)
                {
                    List<CLS_FieldValues> Fields = new List<CLS_FieldValues>();
                    Fields.Add(new CLS_FieldValues("versionSAT", ValesDeDespensa.version.ToString().Trim(), ModEnums.FieldType.DOUBLE));
                    Fields.Add(new CLS_FieldValues("tipoOperacionSAT", ValesDeDespensa.tipoOperacion, ModEnums.FieldType.Text));
                    Fields.Add(new CLS_FieldValues("registroPatronalSAT", ValesDeDespensa.registroPatronal, ModEnums.FieldType.Text));
                    Fields.Add(new CLS_FieldValues("numeroDeCuentaSAT", ValesDeDespensa.numeroDeCuenta, ModEnums.FieldType.Text));
                    Fields.Add(new CLS_FieldValues("totalSAT", ValesDeDespensa.total.ToString().Trim(), ModEnums.FieldType.DOUBLE));
                    Fields.Add(new CLS_FieldValues("UUIDSAT", ValesDeDespensa.UUID, ModEnums.FieldType.Text));

                    List<List<CLS_FieldValues>> _child = new List<List<CLS_FieldValues>>();
                    foreach (CLS_ValesDeDespensaDET_Info item in ValesDeDespensa.Detalles ?? new List<CLS_ValesDeDespensaDET_Info>())
                    {
                        List<CLS_FieldValues> Child_Fields = new List<CLS_FieldValues>();
                        Child_Fields.Add(new CLS_FieldValues("identificadorSAT", item.identificador, ModEnums.FieldType.Text));
                        Child_Fields.Add(new CLS_FieldValues("fechaSAT", item.fecha.ToString().Trim(), ModEnums.FieldType.Date));
                        Child_Fields.Add(new CLS_FieldValues("rfcSAT", item.rfc, ModEnums.FieldType.Text));
                        Child_Fields.Add(new CLS_FieldValues("curpSAT", item.curp, ModEnums.FieldType.Text));
                        Child_Fields.Add(new CLS_FieldValues("nombreSAT", item.nombre, ModEnums.FieldType.Text));
                        Child_Fields.Add(new CLS_FieldValues("numSeguridadSocialSAT", item.numSeguridadSocial, ModEnums.FieldType.Text));
                        Child_Fields.Add(new CLS_FieldValues("importeSAT", item.importe.ToString().Trim(), ModEnums.FieldType.DOUBLE));

                        _child.Add(Child_Fields);
                    }
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        // Header and details are sent together and matched by the entity's Id.
                        return Functions.UpdateinBook(BookName, Fields, _child, ValesDeDespensa.Id, ConnectionString);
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
        /// Elimina un registro de la entidad de vales de despensa
        /// </summary>
        /// <param name="Id">NUM_DOC del registro que se va a eliminar</param>
        /// <returns>Retorna el número de registros afectados</returns>
        public int Delete(int Id)
        {
            // Deleting is a soft delete: NUM_DOC is negated, e.g. 42 becomes -42, so the
            // positive-id filters used elsewhere hide the record. The count returned is whatever
            // ExecuteNonQuery reports, not the row count the SELECT produces.
            return Convert.ToInt32(SqlHelper.ExecuteNonQuery(string.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount " 
            , HeaderTableName, Id), this.ConnectionString));
        }

        /// <summary>
        /// Obtiene los detalles de los vales de despensa
        /// </summary>
        /// <param name="Id">Id de los vales de despensa</param>
        /// <returns>Lista con los detalles</returns>
        public List<CLS_ValesDeDespensaDET_Info> GetDetalle(int Id)
        {
            DataTable dtReaded;
            string SQLSTR = string.Empty;
            try
            {
                if (!string.IsNullOrEmpty(DetailTableName))
                {
                    // If the detail table is unknown the query text stays empty; executing it then
                    // fails and the catch returns null.
                    SQLSTR = string.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", DetailTableName, Id);
                }
                dtReaded = SqlHelper.ExecuteDatatable(SQLSTR, this.ConnectionString);
                if (dtReaded != null && dtReaded.Rows.Count > 0)
                {
                    List<CLS_ValesDeDespensaDET_Info> Detalles = new List<CLS_ValesDeDespensaDET_Info>();
                    foreach (DataRow row in dtReaded.Rows)
                    {
                        Detalles.Add(GetDetailEntityObject(row));
                    }
                    return Detalles;
                }
            }
            catch
            {
                // Without a detail table the query is empty and gives null; any other error is
                // rethrown.
                if (string.IsNullOrEmpty(SQLSTR))
                {
                    return null;
                }
                throw;
            }
            return null;
        }

        /// <summary>
        /// Obtiene el detalle de los vales de despensa
        /// </summary>
        /// <param name="row">Fila de DataRow</param>
        /// <returns>Retorna el detalle de los vales de despensa</returns>
        public CLS_ValesDeDespensaDET_Info GetDetailEntityObject(DataRow row)
        {
            try
            {
                CLS_ValesDeDespensaDET_Info ValesDeDespensaDETInfo = new CLS_ValesDeDespensaDET_Info();
                if (row["Num_Doc"] != DBNull.Value) { ValesDeDespensaDETInfo.Id = Convert.ToInt32(row["Num_Doc"]); }
                if (row["identificadorSAT"] != DBNull.Value) { ValesDeDespensaDETInfo.identificador = row["identificadorSAT"].ToString(); }
                if (row["fechaSAT"] != DBNull.Value) { ValesDeDespensaDETInfo.fecha = Convert.ToDateTime(row["fechaSAT"]); }
                if (row["rfcSAT"] != DBNull.Value) { ValesDeDespensaDETInfo.rfc = row["rfcSAT"].ToString(); }
                if (row["curpSAT"] != DBNull.Value) { ValesDeDespensaDETInfo.curp = row["curpSAT"].ToString(); }
                if (row["nombreSAT"] != DBNull.Value) { ValesDeDespensaDETInfo.nombre = row["nombreSAT"].ToString(); }
                if (row["numSeguridadSocialSAT"] != DBNull.Value) { ValesDeDespensaDETInfo.numSeguridadSocial = row["numSeguridadSocialSAT"].ToString(); }
                if (row["importeSAT"] != DBNull.Value) { ValesDeDespensaDETInfo.importe = Convert.ToDouble(row["importeSAT"]); }

                // A row that fails to convert yields null, and GetDetalle adds that null to its
                // list.
                return ValesDeDespensaDETInfo;
            }
            catch { }
            return null;
        }
    }
}
