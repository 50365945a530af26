/*
 * Reads and writes rows of a header/detail log table pair for the BitacoraControl_LN book, mapping
 * them to CLS_BitacoraControl_LN_Info entities that carry lists of CLS_BitacoraControl_LNDET_Info
 * detail lines. The constructor resolves both physical table names once, through CLS_MAESTRA and
 * the global system connection string, and every method except Delete checks the resolved header
 * name before doing anything. Read methods build SQL text directly, run it through SqlHelper and
 * copy each DataRow column into an entity, skipping DBNull values. Write methods do no SQL
 * themselves: they turn the entity into lists of column name, text value and type tag, and hand
 * them with BookName to Functions.InsertinBook or Functions.UpdateinBook.
 */
namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Text;
    using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
    using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
    using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
    using LORVAVEX.EVRERA.DataAccess;

    public class CLS_BitacoraControl_LN_DAL
    {
        /// <summary>
        /// Used only in the constructor to look up the header and detail table names for BookName;
        /// it stays null when no system connection string is configured.
        /// </summary>
        private CLS_MAESTRA dl;
        private string strConnectionString;

        /// <summary>
        /// Logical book key: the constructor resolves it into physical table names, and the write
        /// methods pass it unchanged to Functions, so reads and writes address the same book.
        /// </summary>
        public const string BookName = "BitacoraControl_LN";

        #region variables
        
        private string _TableName = string.Empty;
        /// <summary>
        /// Physical header table name; while it is empty, the read methods return null and the
        /// write methods return 0.
        /// </summary>
        private string _BitacoraBook = string.Empty;
        /// <summary>
        /// Physical detail table name, read only by GetDetalle to load the lines of one header.
        /// </summary>
        private string _BitacoraDetailBook = string.Empty;

        #endregion

        public CLS_BitacoraControl_LN_DAL()
        {
            // Without a configured system connection string nothing is resolved: ConnectionString
            // stays null and both table names stay empty, so every guarded method takes its null
            // or 0 path.
            if(!string.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
            {
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;

                // Table names are resolved only here, so this instance keeps using the names it
                // found at construction time.
                dl = new CLS_MAESTRA { ConnectionString = ConnectionString };
                this._BitacoraBook = dl.GetHeaderTableName(BookName);
                this._BitacoraDetailBook = dl.GetDetailTableName(BookName);
            }
        }

        /// <summary>
        /// Setter y Getter de la Cadena de Conexion
        /// </summary>
        public string ConnectionString
        {
            get { return this.strConnectionString; }
            // Setting this after construction changes the database that queries run against, but
            // not the table names already resolved from the global connection string.
            set { this.strConnectionString = value; }
        }

        #region Metodos

        /// <summary>
        /// Obtiene una entidad de acuerdo al identificador.
        /// </summary>
        /// <param name="Id">Identificador</param>
        /// <returns>Entidad solicitada</returns>
        public CLS_BitacoraControl_LN_Info GetEntityObject(int Id)
        {
            // An unresolved header table name skips the query entirely and returns null.
            if (!string.IsNullOrEmpty(this._BitacoraBook))
            {
                // Id is an int, so the formatted SQL contains only its digits; for example, 42
                // gives "where id = 42".
                var dt = SqlHelper.ExecuteDatatable(
                    string.Format(
                        @"select * from {0} where id = {1}",
                        this._BitacoraBook,
                        Id),
                    ConnectionString);

                // A missing table or no row for the id gives null rather than an exception.
                if (dt != null)
                {
                    if (dt.Rows.Count > 0)
                    {
                        // Mapping the first row also loads that header's detail lines, which costs
                        // a second query through GetDetalle.
                        return this.GetEntityObject(dt.Rows[0]);
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Obtiene una entidad de acuerdo a la fila de datos solicitada.
        /// </summary>
        /// <param name="row">Fila de datos</param>
        /// <returns>Entidad BitacoraControl_LN_Info</returns>
        private CLS_BitacoraControl_LN_Info GetEntityObject(DataRow row)
        {
            if (row != null)
            {
                CLS_BitacoraControl_LN_Info _BitacoraControl_LN =
                    new CLS_BitacoraControl_LN_Info();

                // Each column is copied only when it is not DBNull, so a NULL column leaves the
                // property at whatever value a new entity starts with.
                if (row["id"] != DBNull.Value)
                {
                    _BitacoraControl_LN.Id =
                        Convert.ToInt32(row["id"]);
                }

                // Date columns are converted with Convert.ToDateTime, so any non-null value must
                // convert to a date.
                if (row["FHA_INICIO"] != DBNull.Value)
                {
                    _BitacoraControl_LN.FHA_INICIO =
                        Convert.ToDateTime(row["FHA_INICIO"]);
                }

                if (row["FHA_FIN"] != DBNull.Value)
                {
                    _BitacoraControl_LN.FHA_FIN =
                        Convert.ToDateTime(row["FHA_FIN"]);
                }

                if (row["Evento"] != DBNull.Value)
                {
                    _BitacoraControl_LN.Evento =
                        row["Evento"].ToString();
                }

                if (row["Articulo"] != DBNull.Value)
                {
                    _BitacoraControl_LN.Articulo =
                        Convert.ToInt32(row["Articulo"]);
                }

                if (row["TipoAccion"] != DBNull.Value)
                {
                    _BitacoraControl_LN.TipoAccion =
                        Convert.ToInt32(row["TipoAccion"]);
                }

                if (row["Estatus"] != DBNull.Value)
                {
                    _BitacoraControl_LN.Estatus =
                        row["Estatus"].ToString();
                }

                if (row["Mensaje"] != DBNull.Value)
                {
                    _BitacoraControl_LN.Mensaje =
                        row["Mensaje"].ToString();
                }

                if (row["NoControl"] != DBNull.Value)
                {
                    _BitacoraControl_LN.NoControl =
                        row["NoControl"].ToString();
                }

                // The value is turned into text before parsing, and Convert.ToBoolean(string)
                // accepts only text such as True or False (ignoring case), so a column whose text
                // is 1 or 0 would raise a FormatException here; Insert and Update write this field
                // as 1 or 0 with a numeric type tag.
                if (row["CorreoEnviado"] != DBNull.Value)
                {
                    _BitacoraControl_LN.CorreoEnviado =
                        Convert.ToBoolean(row["CorreoEnviado"].ToString());
                }

                // The four change-date columns are kept as raw text, not parsed, and the write
                // methods send them back as strings.
                if (row["FHA_CAMBIO_SAT_69"] != DBNull.Value)
                {
                    _BitacoraControl_LN.FHA_CAMBIO_SAT_69 =
                        row["FHA_CAMBIO_SAT_69"].ToString();
                }

                if (row["FHA_CAMBIO_DOC_69"] != DBNull.Value)
                {
                    _BitacoraControl_LN.FHA_CAMBIO_DOC_69 =
                        row["FHA_CAMBIO_DOC_69"].ToString();
                }

                if (row["FHA_CAMBIO_SAT_69B"] != DBNull.Value)
                {
                    _BitacoraControl_LN.FHA_CAMBIO_SAT_69B =
                        row["FHA_CAMBIO_SAT_69B"].ToString();
                }

                if (row["FHA_CAMBIO_DOC_69B"] != DBNull.Value)
                {
                    _BitacoraControl_LN.FHA_CAMBIO_DOC_69B =
                        row["FHA_CAMBIO_DOC_69B"].ToString();
                }

                // Detail lines are fetched only for a positive id, and Detalles can still end up
                // null when GetDetalle finds no rows for it.
                if (_BitacoraControl_LN.Id > 0)
                {
                    _BitacoraControl_LN.Detalles = GetDetalle(_BitacoraControl_LN.Id);
                }

                return _BitacoraControl_LN;
            }
            else
            {
                // A null row is rejected here; the public overload never reaches this branch
                // because it passes Rows[0] only after checking that Count is greater than 0.
                throw new ArgumentNullException("Nulo en el Metodo GetEntityObject");
            }
        }

        /// <summary>
        /// Inserta una entidad en la capa de datos
        /// </summary>
        /// <param name="BitacoraControl_LN">Entidad que se va a insertar</param>
        /// <returns>Identificador de la entidad que fue insertada</returns>
        public int Insert(CLS_BitacoraControl_LN_Info BitacoraControl_LN)
        {
            // Any failure, including one inside Functions.InsertinBook, is rethrown as a plain
            // Exception that carries only the message, so callers see neither the original
            // exception type nor its stack trace.
            try
            {
                // A null entity, or a header table name that is still empty, falls through to the
                // final return of 0.
                if (BitacoraControl_LN != null)
                {
                    // Header columns are sent as name, text value and field-type tag, in a fixed
                    // order that the field list builders of Update mirror.
                    List<CLS_FieldValues> lstfldVals =
                        new List<CLS_FieldValues>();

                    // Dates are formatted with an explicit year-month-day pattern and a 24-hour
                    // clock, so 2:05:09 PM becomes 14:05:09 in the value sent.
                    lstfldVals.Add(new CLS_FieldValues("FHA_INICIO", BitacoraControl_LN.FHA_INICIO.ToString("yyyy-MM-dd HH:mm:ss"), ModEnums.FieldType.Date));

                    lstfldVals.Add(new CLS_FieldValues("FHA_FIN", BitacoraControl_LN.FHA_FIN.ToString("yyyy-MM-dd HH:mm:ss"), ModEnums.FieldType.Date));

                    lstfldVals.Add(new CLS_FieldValues("Evento", BitacoraControl_LN.Evento, ModEnums.FieldType.STRING));

                    // The local id only stringifies Articulo and then TipoAccion; Trim has nothing
                    // to remove from an int's text.
                    int id = BitacoraControl_LN.Articulo;

                    lstfldVals.Add(new CLS_FieldValues("Articulo", id.ToString().Trim(), ModEnums.FieldType.Number));

                    id = BitacoraControl_LN.TipoAccion;

                    lstfldVals.Add(new CLS_FieldValues("TipoAccion", id.ToString().Trim(), ModEnums.FieldType.Number));

                    lstfldVals.Add(new CLS_FieldValues("Estatus", BitacoraControl_LN.Estatus, ModEnums.FieldType.STRING));

                    lstfldVals.Add(new CLS_FieldValues("Mensaje", BitacoraControl_LN.Mensaje, ModEnums.FieldType.STRING));

                    lstfldVals.Add(new CLS_FieldValues("NoControl", BitacoraControl_LN.NoControl, ModEnums.FieldType.STRING));

                    // The boolean is sent as 1 for true and 0 for false, with a numeric type tag.
                    lstfldVals.Add(new CLS_FieldValues("CorreoEnviado", (BitacoraControl_LN.CorreoEnviado == true ? 1 : 0).ToString(), ModEnums.FieldType.Number));

                    lstfldVals.Add(new CLS_FieldValues("FHA_CAMBIO_SAT_69", BitacoraControl_LN.FHA_CAMBIO_SAT_69, ModEnums.FieldType.STRING));

                    lstfldVals.Add(new CLS_FieldValues("FHA_CAMBIO_DOC_69", BitacoraControl_LN.FHA_CAMBIO_DOC_69, ModEnums.FieldType.STRING));

                    lstfldVals.Add(new CLS_FieldValues("FHA_CAMBIO_SAT_69B", BitacoraControl_LN.FHA_CAMBIO_SAT_69B, ModEnums.FieldType.STRING));

                    lstfldVals.Add(new CLS_FieldValues("FHA_CAMBIO_DOC_69B", BitacoraControl_LN.FHA_CAMBIO_DOC_69B, ModEnums.FieldType.STRING));

                    List<List<CLS_FieldValues>> lstDetailList = new List<List<CLS_FieldValues>>();

                    // Each detail line becomes its own field list. No Cabecero_id field is
                    // included, so the link to the header is not part of these values.
                    if (BitacoraControl_LN.Detalles != null)
                    {
                        if (BitacoraControl_LN.Detalles.Count > 0)
                        {
                            foreach (CLS_BitacoraControl_LNDET_Info detalle in BitacoraControl_LN.Detalles)
                            {
                                List<CLS_FieldValues> lstdfldVals = new List<CLS_FieldValues>();
                                lstdfldVals.Add(new CLS_FieldValues("ArticuloLocal", detalle.ArticuloLocal, ModEnums.FieldType.STRING));

                                lstdfldVals.Add(new CLS_FieldValues("TipoLocal", detalle.TipoLocal, ModEnums.FieldType.STRING));

                                lstdfldVals.Add(new CLS_FieldValues("TOT_DescargadosLocal", detalle.TOT_DescargadosLocal.ToString().Trim(), ModEnums.FieldType.Number));

                                lstdfldVals.Add(new CLS_FieldValues("TOT_EliminadosLocal", detalle.TOT_EliminadosLocal.ToString().Trim(), ModEnums.FieldType.Number));

                                lstdfldVals.Add(new CLS_FieldValues("GranTotalLocal", detalle.GranTotalLocal.ToString().Trim(), ModEnums.FieldType.Number));

                                lstDetailList.Add(lstdfldVals);
                            }
                        }
                    }

                    if (!string.IsNullOrEmpty(this._BitacoraBook))
                    {
                        // An empty detail collection is passed as null rather than as an empty
                        // list. The result is whatever InsertinBook returns, which the summary
                        // above describes as the new id.
                        return Functions.InsertinBook(BookName, lstfldVals, lstDetailList.Count > 0 ? lstDetailList : null, ConnectionString);
                    }
                }
            }
            catch(Exception exc)
            {
                throw new Exception(exc.Message);
            }

            return 0;
        }

        /// <summary>
        /// Actualiza una entidad en la capa de datos
        /// </summary>
        /// <param name="BitacoraControl_LN">Entidad que se va a actualizar</param>
        /// <returns>Identificador de la entidad que fue actualizada</returns>
        public int Update(CLS_BitacoraControl_LN_Info BitacoraControl_LN)
        {
            CLS_FieldValues fldVals;
            List<CLS_FieldValues> lstfldVals = default;
            List<CLS_FieldValues> lstdfldVals;
            List<List<CLS_FieldValues>> lstDetailList = default;

            try
            {
                if (BitacoraControl_LN != null)
                {
                    lstfldVals =
                        new List<CLS_FieldValues>();

                    // Unlike Insert, dates here use DateTime.ToString() with no format, so their
                    // text follows the current culture of the running thread.
                    fldVals =
                        new CLS_FieldValues("FHA_INICIO", BitacoraControl_LN.FHA_INICIO.ToString().Trim(), ModEnums.FieldType.Date);
                    lstfldVals.Add(fldVals);

                    fldVals =
                        new CLS_FieldValues("FHA_FIN", BitacoraControl_LN.FHA_FIN.ToString().Trim(), ModEnums.FieldType.Date);
                    lstfldVals.Add(fldVals);

                    fldVals =
                        new CLS_FieldValues("Evento", BitacoraControl_LN.Evento, ModEnums.FieldType.STRING);
                    lstfldVals.Add(fldVals);

                    int id = BitacoraControl_LN.Articulo;
                    fldVals =
                        new CLS_FieldValues(
                            "Articulo", 
                            id.ToString().Trim(),
                            ModEnums.FieldType.Number);
                    lstfldVals.Add(fldVals);

                    id = BitacoraControl_LN.TipoAccion;

                    fldVals =
                        new CLS_FieldValues(
                            "TipoAccion",
                            id.ToString().Trim(),
                            ModEnums.FieldType.Number);

                    lstfldVals.Add(fldVals);

                    fldVals =
                       new CLS_FieldValues("Estatus", BitacoraControl_LN.Estatus, ModEnums.FieldType.STRING);
                    lstfldVals.Add(fldVals);

                    fldVals =
                       new CLS_FieldValues("Mensaje", BitacoraControl_LN.Mensaje, ModEnums.FieldType.STRING);
                    lstfldVals.Add(fldVals);

                    fldVals =
                        new CLS_FieldValues("NoControl", BitacoraControl_LN.NoControl, ModEnums.FieldType.STRING);

                    lstfldVals.Add(fldVals);

                    fldVals =
                       new CLS_FieldValues("CorreoEnviado", (BitacoraControl_LN.CorreoEnviado == true ? 1 : 0).ToString(), ModEnums.FieldType.Number);
                    lstfldVals.Add(fldVals);

                    fldVals =
                       new CLS_FieldValues("FHA_CAMBIO_SAT_69", BitacoraControl_LN.FHA_CAMBIO_SAT_69, ModEnums.FieldType.STRING);
                    lstfldVals.Add(fldVals);

                    fldVals =
                       new CLS_FieldValues("FHA_CAMBIO_DOC_69", BitacoraControl_LN.FHA_CAMBIO_DOC_69, ModEnums.FieldType.STRING);
                    lstfldVals.Add(fldVals);

                    fldVals =
                       new CLS_FieldValues("FHA_CAMBIO_SAT_69B", BitacoraControl_LN.FHA_CAMBIO_SAT_69B, ModEnums.FieldType.STRING);
                    lstfldVals.Add(fldVals);

                    fldVals =
                       new CLS_FieldValues("FHA_CAMBIO_DOC_69B", BitacoraControl_LN.FHA_CAMBIO_DOC_69B, ModEnums.FieldType.STRING);
                    lstfldVals.Add(fldVals);

                    // A null Detalles is treated as an empty collection, so UpdateinBook always
                    // receives a list, possibly empty, whereas Insert sends null when there are no
                    // lines.
                    lstDetailList = new List<List<CLS_FieldValues>>();

                    foreach (var detalle in BitacoraControl_LN.Detalles ?? new List<CLS_BitacoraControl_LNDET_Info>())
                    {
                        lstdfldVals = new List<CLS_FieldValues>();

                        fldVals =
                        new CLS_FieldValues("ArticuloLocal", detalle.ArticuloLocal, ModEnums.FieldType.STRING);
                        lstdfldVals.Add(fldVals);

                        fldVals =
                            new CLS_FieldValues("TipoLocal", detalle.TipoLocal, ModEnums.FieldType.STRING);
                        lstdfldVals.Add(fldVals);

                        fldVals =
                            new CLS_FieldValues(
                                "TOT_DescargadosLocal",
                                detalle.TOT_DescargadosLocal.ToString().Trim(),
                                ModEnums.FieldType.Number);
                        lstdfldVals.Add(fldVals);

                        fldVals =
                            new CLS_FieldValues(
                                "TOT_EliminadosLocal",
                                detalle.TOT_EliminadosLocal.ToString().Trim(),
                                ModEnums.FieldType.Number);
                        lstdfldVals.Add(fldVals);

                        fldVals =
                            new CLS_FieldValues(
                                "GranTotalLocal",
                                detalle.GranTotalLocal.ToString().Trim(),
                                ModEnums.FieldType.Number);
                        lstdfldVals.Add(fldVals);

                        lstDetailList.Add(lstdfldVals);
                    }

                    if (!string.IsNullOrEmpty(this._BitacoraBook))
                    {
                        // The header row is addressed by the entity's Id, and the result is
                        // whatever UpdateinBook returns. Any exception is rewrapped below with
                        // only its message.
                        return Functions.UpdateinBook(BookName, lstfldVals, lstDetailList, BitacoraControl_LN.Id, ConnectionString);
                    }
                }
            }
            catch(Exception exc)
            {
                throw new Exception(exc.Message);
            }

            return 0;
        }

        /// <summary>
        /// Actualiza una entidad en la capa de datos
        /// </summary>
        /// <param name="BitacoraControl_LN">Entidad que se va a actualizar</param>
        /// <returns>Identificador de la entidad que fue actualizada</returns>
        public int UpdateResul(CLS_BitacoraControl_LN_Info BitacoraControl_LN)
        {
            CLS_FieldValues fldVals;
            // Only result-related columns are sent: the end date, status, message and the four
            // change-date texts, plus the detail lines. The start date, event, article, action
            // type, control number and mail flag are not in the field list.
            List<CLS_FieldValues> lstfldVals = new List<CLS_FieldValues>();
            List<CLS_FieldValues> lstdfldVals;
            List<List<CLS_FieldValues>> lstDetailList = new List<List<CLS_FieldValues>>();

            try
            {
                if (BitacoraControl_LN != null)
                {
                    // As in Update, the end date is formatted with the current culture rather than
                    // the fixed pattern that Insert uses.
                    fldVals =
                        new CLS_FieldValues("FHA_FIN", BitacoraControl_LN.FHA_FIN.ToString().Trim(), ModEnums.FieldType.Date);
                    lstfldVals.Add(fldVals);

                    fldVals =
                       new CLS_FieldValues("Estatus", BitacoraControl_LN.Estatus, ModEnums.FieldType.STRING);
                    lstfldVals.Add(fldVals);

                    fldVals =
                       new CLS_FieldValues("Mensaje", BitacoraControl_LN.Mensaje, ModEnums.FieldType.STRING);
                    lstfldVals.Add(fldVals);

                    fldVals =
                       new CLS_FieldValues("FHA_CAMBIO_SAT_69", BitacoraControl_LN.FHA_CAMBIO_SAT_69, ModEnums.FieldType.STRING);
                    lstfldVals.Add(fldVals);

                    fldVals =
                       new CLS_FieldValues("FHA_CAMBIO_DOC_69", BitacoraControl_LN.FHA_CAMBIO_DOC_69, ModEnums.FieldType.STRING);
                    lstfldVals.Add(fldVals);

                    fldVals =
                       new CLS_FieldValues("FHA_CAMBIO_SAT_69B", BitacoraControl_LN.FHA_CAMBIO_SAT_69B, ModEnums.FieldType.STRING);
                    lstfldVals.Add(fldVals);

                    fldVals =
                       new CLS_FieldValues("FHA_CAMBIO_DOC_69B", BitacoraControl_LN.FHA_CAMBIO_DOC_69B, ModEnums.FieldType.STRING);
                    lstfldVals.Add(fldVals);

                    lstDetailList = new List<List<CLS_FieldValues>>();

                    // Detail lines are built exactly as in Update, with a null Detalles producing
                    // an empty list.
                    foreach (var detalle in BitacoraControl_LN.Detalles ?? new List<CLS_BitacoraControl_LNDET_Info>())
                    {
                        lstdfldVals = new List<CLS_FieldValues>();
                        lstdfldVals.Add(new CLS_FieldValues("ArticuloLocal", detalle.ArticuloLocal, ModEnums.FieldType.STRING));

                        lstdfldVals.Add(new CLS_FieldValues("TipoLocal", detalle.TipoLocal, ModEnums.FieldType.STRING));

                        lstdfldVals.Add(new CLS_FieldValues("TOT_DescargadosLocal", detalle.TOT_DescargadosLocal.ToString().Trim(), ModEnums.FieldType.Number));

                        lstdfldVals.Add(new CLS_FieldValues("TOT_EliminadosLocal", detalle.TOT_EliminadosLocal.ToString().Trim(), ModEnums.FieldType.Number));

                        lstdfldVals.Add(new CLS_FieldValues("GranTotalLocal", detalle.GranTotalLocal.ToString().Trim(), ModEnums.FieldType.Number));

                        lstDetailList.Add(lstdfldVals);
                    }

                    if (!string.IsNullOrEmpty(this._BitacoraBook))
                    {
                        // A null entity or an unresolved header table name skips the call, and the
                        // method returns 0.
                        return Functions.UpdateinBook(BookName, lstfldVals, lstDetailList, BitacoraControl_LN.Id, ConnectionString);
                    }
                }
            }
            catch(Exception exc)
            {
                throw new Exception(exc.Message);
            }

            return 0;
        }

        /// <summary>
        /// Actualiza una entidad en la capa de datos
        /// </summary>
        /// <param name="BitacoraControl_LN">Entidad que se va a actualizar</param>
        /// <returns>Identificador de la entidad que fue actualizada</returns>
        public int UpdateEnvioCorreo(CLS_BitacoraControl_LN_Info BitacoraControl_LN)
        {
            List<CLS_FieldValues> lstfldVals = default;
            try
            {
                if (BitacoraControl_LN != null)
                {
                    lstfldVals =
                        new List<CLS_FieldValues>();

                    // The field list holds only the mail flag as 1 or 0, and null is passed for
                    // details, unlike Update and UpdateResul, which pass a list even when it is
                    // empty.
                    lstfldVals.Add(new CLS_FieldValues("CorreoEnviado", (BitacoraControl_LN.CorreoEnviado == true ? 1 : 0).ToString(), ModEnums.FieldType.Number));

                    if (!string.IsNullOrEmpty(this._BitacoraBook))
                    {
                        return Functions.UpdateinBook(BookName, lstfldVals, null, BitacoraControl_LN.Id, ConnectionString);
                    }
                }
            }
            catch(Exception exc)
            {
                throw new Exception(exc.Message);
            }

            return 0;
        }

        /// <summary>
        /// Elimina una entidad de la capa de datos
        /// </summary>
        /// <param name="Id">Entidad que se va a eliminar</param>
        /// <returns>Identificador de la entidad que fue eliminada</returns>
        public int Delete(int Id)
        {
            // Unlike the other methods, this one does not check _BitacoraBook before running. The
            // Id is an int, so only its digits enter the SQL text, and the value returned is
            // whatever ExecuteNonQuery yields, converted to int.
            return
                Convert.ToInt32(
                SqlHelper.ExecuteNonQuery(
                    string.Format(
                        "delete {0} where Id = {1}",
                        _BitacoraBook, Id),
                    ConnectionString));
        }

        /// <summary>
        /// Obtiene la ultima bitacora generada
        /// </summary>
        /// <returns>Bitacora de Excepcion</returns>
        public DataTable GetLastBitacora()
        {
            try
            {
                if (!string.IsNullOrEmpty(this._BitacoraBook))
                {
                    // Selects the single row whose id equals the table's maximum id, returning
                    // five raw columns rather than a mapped entity. On an empty table, MAX(id) is
                    // NULL and matches no row.
                    StringBuilder sb =
                        new StringBuilder("SELECT ");
                    sb.AppendLine();
                    sb.AppendLine("top 1 ");
                    sb.AppendLine("[id],  ");
                    sb.AppendLine("[FHA_INICIO],  ");
                    sb.AppendLine("[FHA_FIN],  ");
                    sb.AppendLine("[Estatus],  ");
                    sb.AppendLine("[NoControl]  ");
                    sb.AppendLine("FROM " + this._BitacoraBook + "  ");
                    sb.AppendLine("WHERE Id = (SELECT MAX(id) FROM " + this._BitacoraBook + ")");

                    return
                        SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);
                }

                // An unresolved header table name gives null rather than an empty table.
                return null;
            }
            catch (Exception exc)
            {
                throw new Exception(exc.Message);
            }
        }

        /// <summary>
        /// Obtiene el identificador de la ultima Bitacora
        /// </summary>
        /// <returns>identificador de la ultima Bitacora</returns>
        public int GetIdLastBitacora()
        {
            DataTable _Data;

            try
            {
                if (!string.IsNullOrEmpty(this._BitacoraBook))
                {
                    StringBuilder sb =
                        new StringBuilder();
                    // MAX over an empty table still yields one row, with a NULL value.
                    sb.AppendLine("SELECT MAX(id) FROM " + this._BitacoraBook + "  ");
                                 
                    _Data = SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);

                    if (_Data != null)
                    {
                        if (_Data.Rows.Count > 0)
                        {
                            // DBNull's text is empty, so an empty table returns 0; with ids 3, 8
                            // and 12 the query yields 12.
                            if (!string.IsNullOrEmpty(_Data.Rows[0][0].ToString()))
                            {
                                return Convert.ToInt32(_Data.Rows[0][0].ToString());
                            }
                            return 0;
                        }
                    }
                    else
                    {
                        return 0;
                    }
                }
                // Also reached when the query returns a table with no rows, or when the header
                // table name is empty.
                return 0;
            }
            catch (Exception exc)
            {
                throw new Exception(exc.Message);
            }
        }

        /// <summary>
        /// Obtiene la bitacora anterior a la reevisada en base a su NoControl
        /// </summary>
        /// <param name="NoControl">Numero de Control</param>
        /// <returns>Bitacora de Excepcion</returns>
        public DataTable GetPreviousBitacora(String NoControl)
        {
            try
            {
                if (!string.IsNullOrEmpty(this._BitacoraBook))
                {
                    // Single quotes are doubled so that the control number stays inside the SQL
                    // string literal; a null argument becomes an empty string and matches only
                    // rows whose NoControl is empty.
                    string noControl = (NoControl ?? string.Empty).Replace("'", "''");

                    StringBuilder sb =
                        new StringBuilder("SELECT ");
                    sb.AppendLine();
                    sb.AppendLine("top 1 ");
                    sb.AppendLine("[Id],  ");
                    sb.AppendLine("[FHA_INICIO],  ");
                    sb.AppendLine("[FHA_FIN],  ");
                    sb.AppendLine("[Estatus],  ");
                    sb.AppendLine("[NoControl]  ");
                    sb.AppendLine("FROM " + this._BitacoraBook + "  ");
                    sb.AppendLine("WHERE NoControl = '" + noControl + "' ");
                    // Only rows with status C qualify, and the newest qualifying row by id is
                    // taken.
                    sb.AppendLine("AND Estatus = 'C' ");
                    // The excluded id is the maximum of the whole table, not of this control
                    // number: with status C rows 5, 7 and 9 for the number and 9 as the table
                    // maximum, row 7 is returned, but if another number owns id 10, row 9 is
                    // returned instead.
                    sb.AppendLine("AND Id <> (SELECT MAX(Id) FROM " + this._BitacoraBook + ") ");
                    sb.AppendLine("ORDER BY Id DESC");

                    return
                        SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);
                }

                return null;
            }
            catch (Exception exc)
            {
                throw new Exception(exc.Message);
            }
        }

        /// <summary>
        /// Builds one batch of two SELECT statements for the same control number and status C: the
        /// first skips the newest such row and takes the next one, and the second takes the newest.
        /// With rows 5, 7 and 9 they yield 7 and 9. Which result set ends up in the returned
        /// DataTable depends on SqlHelper.ExecuteDatatable.
        /// </summary>
        public DataTable GetPreviousVSCURRENTBitacora(String NoControl)
        {
            try
            {
                if (!string.IsNullOrEmpty(this._BitacoraBook))
                {
                    // Quotes are doubled exactly as in GetPreviousBitacora, and the escaped value
                    // is reused in all three places where the number appears in the batch.
                    string noControl = (NoControl ?? string.Empty).Replace("'", "''");

                    StringBuilder sb =
                        new StringBuilder("SELECT ");
                    sb.AppendLine();
                    sb.AppendLine("top 1 ");
                    sb.AppendLine("[Id],  ");
                    sb.AppendLine("[FHA_INICIO],  ");
                    sb.AppendLine("[FHA_FIN],  ");
                    sb.AppendLine("[Estatus],  ");
                    sb.AppendLine("[NoControl]  ");
                    sb.AppendLine("FROM " + this._BitacoraBook + "  ");
                    sb.AppendLine("WHERE NoControl = '" + noControl + "' ");
                    sb.AppendLine("AND Estatus = 'C' ");
                    // The exclusion here is per control number, unlike GetPreviousBitacora, which
                    // excludes the maximum id of the whole table.
                    sb.AppendLine("AND Id not in (SELECT TOP 1 Id FROM " + this._BitacoraBook + " WHERE NoControl = '" + noControl + "' AND Estatus = 'C' ORDER BY Id DESC) ");
                    sb.AppendLine("ORDER BY Id DESC");
                    // Nothing but the newline from AppendLine separates this second statement from
                    // the first one in the batch text.
                    sb.AppendLine("SELECT ");
                    sb.AppendLine("top 1 ");
                    sb.AppendLine("[Id],  ");
                    sb.AppendLine("[FHA_INICIO],  ");
                    sb.AppendLine("[FHA_FIN],  ");
                    sb.AppendLine("[Estatus],  ");
                    sb.AppendLine("[NoControl]  ");
                    sb.AppendLine("FROM " + this._BitacoraBook + "  ");
                    sb.AppendLine("WHERE NoControl = '" + noControl + "' ");
                    sb.AppendLine("AND Estatus = 'C' ");
                    sb.AppendLine("ORDER BY Id DESC");

                    return
                        SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);
                }

                return null;
            }
            catch (Exception exc)
            {
                throw new Exception(exc.Message);
            }
        }

        /// <summary>
        /// Obtiene la fecha de la ultima descarga
        /// </summary>
        public string UltimaFechaDescarga()
        {
            DataTable dt = default;
            string date = default;
            try
            {
                if (!string.IsNullOrEmpty(this._BitacoraBook))
                {
                    StringBuilder sb =
                        new StringBuilder();
                    // Takes the newest status C row by id. Its FHA_INICIO is returned through
                    // ToString, so the text follows the current culture, and a NULL start date
                    // gives an empty string.
                    sb.AppendLine("SELECT TOP 1 * FROM " + this._BitacoraBook + " WHERE Estatus = 'C' ORDER BY Id DESC");

                    dt = SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);

                    // This check assumes ExecuteDatatable returned a table; there is no null check
                    // here, unlike GetEntityObject.
                    if(dt.Rows.Count > 0)
                    {
                        date = dt.Rows[0]["FHA_INICIO"].ToString();
                    }
                    else
                    {
                        // No matching row and an unresolved table name both give an empty string,
                        // never null.
                        date = string.Empty;
                    }
                }
                else
                {
                    date = string.Empty;
                }
            }
            catch (Exception exc)
            {
                // The error is rewrapped with a fixed prefix in front of the original message
                // only.
                throw new Exception("Ocurrio un error al obtener la última bitacora de descarga " + exc.Message);
            }

            return date;
        }

        /// <summary>
        /// Obtiene los registros del detalle de la bitacora.
        /// </summary>
        /// <param name="Id">Identificador de Bitacora</param>
        /// <returns>Lista de entidad de CLS_BitacoraControl_LNDET_Info</returns>

        public List<CLS_BitacoraControl_LNDET_Info> GetDetalle(int Id)
        {
            DataTable _Data;
            var sqlquery = string.Empty;
            try
            {
                // When the detail table name is empty, sqlquery stays empty but is still executed.
                // Any exception that follows is swallowed by the catch below and null is returned,
                // while exceptions with a known table name are rethrown.
                if (!string.IsNullOrEmpty(this._BitacoraDetailBook))
                {
                    // Lines are the rows whose Cabecero_id equals the header id, ordered by their
                    // own id, so their order is stable between reads. Id is an int, so only its
                    // digits enter the SQL text.
                    sqlquery = string.Format(@"SELECT * FROM {0} WHERE Cabecero_id = {1} ORDER BY id;",
                       _BitacoraDetailBook, Id);
                }

                _Data = SqlHelper.ExecuteDatatable(sqlquery, ConnectionString);

                // No rows gives null, not an empty list; this is how GetEntityObject can leave
                // Detalles null.
                if (_Data != null &&  _Data.Rows.Count > 0)
                {
                    var lstBitDets = new List<CLS_BitacoraControl_LNDET_Info>();
                    foreach (DataRow row in _Data.Rows)
                    {
                        // GetDetalEntityObject returns null for a row it cannot map, and that null
                        // is added to the list as it is.
                        lstBitDets.Add(GetDetalEntityObject(row));
                    }

                    return lstBitDets;
                }

                return null;
            }
            catch (Exception exc)
            {
                if (string.IsNullOrEmpty(this._BitacoraDetailBook))
                {
                    return null;
                }

                throw new Exception(exc.Message);
            }
        }

        
        /// <summary>
        /// Maps one detail row field by field, skipping DBNull columns. Any exception, such as a
        /// missing column or a value Convert.ToInt32 cannot convert, is swallowed, and null is
        /// returned instead of a partial object.
        /// </summary>
        public CLS_BitacoraControl_LNDET_Info GetDetalEntityObject(DataRow row)
        {
            try
            {
                CLS_BitacoraControl_LNDET_Info detalleobj = new CLS_BitacoraControl_LNDET_Info();
                // DataRow column lookup ignores case when the name is unambiguous, so "Id" here
                // and "id" in the header mapping both find an id column.
                if (row["Id"] != DBNull.Value)
                    detalleobj.Id = Convert.ToInt32(row["Id"]);

                if (row["ArticuloLocal"] != DBNull.Value)
                    detalleobj.ArticuloLocal = row["ArticuloLocal"].ToString();

                if (row["TipoLocal"] != DBNull.Value)
                    detalleobj.TipoLocal = row["TipoLocal"].ToString();

                // The three totals are converted to int, so a non-null value outside the int range
                // or in a non-numeric form lands in the catch and the whole line maps to null.
                if (row["TOT_DescargadosLocal"] != DBNull.Value)
                    detalleobj.TOT_DescargadosLocal = Convert.ToInt32(row["TOT_DescargadosLocal"]);

                if (row["TOT_EliminadosLocal"] != DBNull.Value)
                    detalleobj.TOT_EliminadosLocal = Convert.ToInt32(row["TOT_EliminadosLocal"]);

                if (row["GranTotalLocal"] != DBNull.Value)
                    detalleobj.GranTotalLocal = Convert.ToInt32(row["GranTotalLocal"]);

                return detalleobj;
            }
            catch { }

            return null;
        }


        #endregion
    }
}
