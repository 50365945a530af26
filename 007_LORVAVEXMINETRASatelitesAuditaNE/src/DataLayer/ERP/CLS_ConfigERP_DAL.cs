/*
 * Reads and writes one ERP configuration record, stored as a "ConfigERP" book: a header holds the
 * file paths, two decimal settings and two optional dates, and the detail rows hold a template id
 * with minimum and maximum days. The constructor looks up the header and detail table names
 * through CLS_MAESTRA. Insert and Update turn the entity into lists of name, value and type
 * triples and pass them to the shared book functions. Reads query the header table by NUM_DOC, map
 * the row, then run a second query for the detail rows. Each method catches any exception and
 * throws a new one whose message starts with a method label; the original exception is not
 * attached.
 */
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP
{
    /// <summary>
    /// Both the read methods and the table-name lookup depend on the constructor having run while
    /// CONFIG.SystemConnectionString was set.
    /// </summary>
    class CLS_ConfigERP_DAL
    {
        #region Atributos
        /// <summary>
        /// Book key used twice: to look up the physical table names and as the book argument to
        /// InsertinBook and UpdateinBook.
        /// </summary>
        public const string BookName = "ConfigERP";
        /// <summary>
        /// Stays null when the constructor finds no system connection string.
        /// </summary>
        public CLS_MAESTRA MaestraDAL;
        /// <summary>
        /// Null when the constructor skipped the lookup; in that case both GetEntityObject
        /// overloads that query by table throw "No encontré la tabla...".
        /// </summary>
        private string HeaderTableName;
        /// <summary>
        /// Null when the constructor skipped the lookup; GetDetails then returns null instead of
        /// throwing, so an entity loads with no templates.
        /// </summary>
        private string DetailTableName;
        /// <summary>
        /// Can be reassigned after construction, but the table names were resolved once from CONFIG
        /// and are not looked up again.
        /// </summary>
        public string ConnectionString { get; set; }
        #endregion


        #region Constructores
        public CLS_ConfigERP_DAL()
        {
            // With an empty connection string nothing is set, so ConnectionString, MaestraDAL and
            // both table names all stay null.
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString) )
            {
                this.ConnectionString = CONFIG.SystemConnectionString;
                this.MaestraDAL = new CLS_MAESTRA();
                this.HeaderTableName = this.MaestraDAL.GetHeaderTableName(BookName);
                this.DetailTableName = this.MaestraDAL.GetDetailTableName(BookName);
            }
        }
        #endregion

        #region Métodos
        /// <summary>
        /// Returns whatever Functions.InsertinBook returns for the new header, together with one
        /// detail row per template.
        /// </summary>
        public int Insert(CLS_ConfigERPInfo ConfigERPInfo)
        {
            try
            {
                if (ConfigERPInfo != null)
                {
                    //Datos del Encabezado
                    List<CLS_FieldValues> HeaderInfo = new List<CLS_FieldValues>();
                    HeaderInfo.Add(new CLS_FieldValues("TxtPath", ConfigERPInfo.TxtPath, ModEnums.FieldType.fldtCHAR));
                    HeaderInfo.Add(new CLS_FieldValues("ExitososPath", ConfigERPInfo.ExitososPath, ModEnums.FieldType.fldtCHAR));
                    HeaderInfo.Add(new CLS_FieldValues("ErroresPath", ConfigERPInfo.ErroresPath, ModEnums.FieldType.fldtCHAR));
                    // Numeric and date values are sent as strings produced by ToString(); the
                    // field type tells the book layer how to interpret each one.
                    HeaderInfo.Add(new CLS_FieldValues("DiferenciaCantidades", ConfigERPInfo.DiferenciaCantidades.ToString(), ModEnums.FieldType.fldtNUMBER));
                    // DateTime.MinValue marks an unset date, so the column is left out of the
                    // header list. GetEntityObject(DataRow) leaves DBNull dates at MinValue, so an
                    // unset date stays unset after a read and a save.
                    if (ConfigERPInfo.FechaEntradaVigor != DateTime.MinValue) HeaderInfo.Add(new CLS_FieldValues("FechaEntradaVigor", ConfigERPInfo.FechaEntradaVigor.ToString(), ModEnums.FieldType.fldtDATE));
                    HeaderInfo.Add(new CLS_FieldValues("ToleranciaEntregaPendiente", ConfigERPInfo.ToleranciaEntregaPendiente.ToString(), ModEnums.FieldType.fldtNUMBER));
                    if (ConfigERPInfo.FechaInicioValidacion != DateTime.MinValue) HeaderInfo.Add(new CLS_FieldValues("FechaInicioValidacion", ConfigERPInfo.FechaInicioValidacion.ToString(), ModEnums.FieldType.fldtDATE));

                    //Datos del Detalle
                    List<List<CLS_FieldValues>> DetailInfo;
                    List<CLS_FieldValues> temp;
                    DetailInfo = new List<List<CLS_FieldValues>>();

                    // A null Plantillas list sends null detail info; an empty list sends an empty
                    // outer list. The book functions receive these as two different inputs.
                    if (ConfigERPInfo.Plantillas != null)
                    {
                        foreach (CLS_ConfigPlantillaInfo x in ConfigERPInfo.Plantillas)
                        {
                            temp = new List<CLS_FieldValues>();
                            temp.Add(new CLS_FieldValues("IdPlantilla", x.IdPlantilla.ToString(), ModEnums.FieldType.fldtNUMBER));
                            // The column names DMinimo and DMaximo differ from the property names.
                            // GetDetailObject reads the same column names back.
                            temp.Add(new CLS_FieldValues("DMinimo", x.DiasMinimo.ToString(), ModEnums.FieldType.fldtNUMBER));
                            temp.Add(new CLS_FieldValues("DMaximo", x.DiasMaximo.ToString(), ModEnums.FieldType.fldtNUMBER));
                            DetailInfo.Add(temp);
                        }
                    }
                    else
                    {
                        DetailInfo = null;
                    }
                    
                    
                    return Functions.InsertinBook(BookName, HeaderInfo, DetailInfo, ConnectionString);
                }
                else
                {
                    throw new Exception("No se recibio parametro para agregar.");
                }
            }
            catch (Exception e)
            {
                // For example, a null argument surfaces as "Insert: No se recibio parametro para
                // agregar."; the stack trace of the inner error is lost.
                throw new Exception(string.Format("Insert: {0}", e.Message));
            }
        }
        /// <summary>
        /// Builds exactly the same header and detail lists as Insert, then passes ConfigERPInfo.Id
        /// so UpdateinBook knows which document to change.
        /// </summary>
        public int Update(CLS_ConfigERPInfo ConfigERPInfo)
        {
            try
            {
                if (ConfigERPInfo != null)
                {
                    //Datos del Encabezado
                    List<CLS_FieldValues> HeaderInfo = new List<CLS_FieldValues>();
                    HeaderInfo.Add(new CLS_FieldValues("TxtPath", ConfigERPInfo.TxtPath, ModEnums.FieldType.fldtCHAR));
                    HeaderInfo.Add(new CLS_FieldValues("ExitososPath", ConfigERPInfo.ExitososPath, ModEnums.FieldType.fldtCHAR));
                    HeaderInfo.Add(new CLS_FieldValues("ErroresPath", ConfigERPInfo.ErroresPath, ModEnums.FieldType.fldtCHAR));
                    HeaderInfo.Add(new CLS_FieldValues("DiferenciaCantidades", ConfigERPInfo.DiferenciaCantidades.ToString(), ModEnums.FieldType.fldtNUMBER));
                    if (ConfigERPInfo.FechaEntradaVigor != DateTime.MinValue) HeaderInfo.Add(new CLS_FieldValues("FechaEntradaVigor", ConfigERPInfo.FechaEntradaVigor.ToString(), ModEnums.FieldType.fldtDATE));
                    HeaderInfo.Add(new CLS_FieldValues("ToleranciaEntregaPendiente", ConfigERPInfo.ToleranciaEntregaPendiente.ToString(), ModEnums.FieldType.fldtNUMBER));
                    if (ConfigERPInfo.FechaInicioValidacion != DateTime.MinValue) HeaderInfo.Add(new CLS_FieldValues("FechaInicioValidacion", ConfigERPInfo.FechaInicioValidacion.ToString(), ModEnums.FieldType.fldtDATE));

                    //Datos del Detalle
                    List<List<CLS_FieldValues>> DetailInfo;
                    List<CLS_FieldValues> temp;
                    DetailInfo = new List<List<CLS_FieldValues>>();

                    if (ConfigERPInfo.Plantillas != null)
                    {
                        foreach (CLS_ConfigPlantillaInfo x in ConfigERPInfo.Plantillas)
                        {
                            temp = new List<CLS_FieldValues>();
                            temp.Add(new CLS_FieldValues("IdPlantilla", x.IdPlantilla.ToString(), ModEnums.FieldType.fldtNUMBER));
                            temp.Add(new CLS_FieldValues("DMinimo", x.DiasMinimo.ToString(), ModEnums.FieldType.fldtNUMBER));
                            temp.Add(new CLS_FieldValues("DMaximo", x.DiasMaximo.ToString(), ModEnums.FieldType.fldtNUMBER));
                            DetailInfo.Add(temp);
                        }
                    }
                    else
                    {
                        DetailInfo = null;
                    }


                    // Id comes from the entity, which GetEntityObject(DataRow) fills from NUM_DOC.
                    return Functions.UpdateinBook(BookName, HeaderInfo, DetailInfo, ConfigERPInfo.Id, ConnectionString);
                }
                else
                {
                    // The message text is the same one Insert uses, and only the "Update:" prefix
                    // from the catch tells the two apart.
                    throw new Exception("No se recibio parametro para agregar.");
                }
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("Update: {0}", e.Message));
            }
        }
        /// <summary>
        /// Returns null when no header row has this NUM_DOC. Id is a long, so only its digits and
        /// sign reach the formatted SQL.
        /// </summary>
        public CLS_ConfigERPInfo GetEntityObject(long Id)
        {
            try
            {
                if (!string.IsNullOrEmpty(this.HeaderTableName))
                {
                    string sql = string.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", this.HeaderTableName, Id);
                    DataTable dt = SqlHelper.ExecuteDatatable(sql, ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        return GetEntityObject(dt.Rows[0]);
                    }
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
        /// Takes the first header row with a positive NUM_DOC. With no ORDER BY, the database
        /// decides which row comes first when several exist.
        /// </summary>
        public CLS_ConfigERPInfo GetEntityObjectTopOne()
        {
            try
            {
                if (!string.IsNullOrEmpty(this.HeaderTableName))
                {
                    string sql = string.Format("SELECT TOP(1) * FROM {0} WHERE NUM_DOC>0", this.HeaderTableName);
                    DataTable dt = SqlHelper.ExecuteDatatable(sql, ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        return GetEntityObject(dt.Rows[0]);
                    }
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
        /// Maps one header row, then fetches its templates. A missing column makes the DataRow
        /// indexer throw, and that error is wrapped like any other.
        /// </summary>
        public CLS_ConfigERPInfo GetEntityObject(DataRow Row)
        {
            try
            {
                if (Row != null)
                {
                    CLS_ConfigERPInfo ConfigERPInfo = new CLS_ConfigERPInfo();
                    // The DataRow indexer returns DBNull, not null, for empty cells, so these
                    // checks always pass. An empty path column therefore becomes an empty string.
                    if (Row["NUM_DOC"] != null) { ConfigERPInfo.Id = int.Parse(Row["NUM_DOC"].ToString()); }
                    if (Row["TxtPath"] != null) { ConfigERPInfo.TxtPath = Row["TxtPath"].ToString(); }
                    if (Row["ErroresPath"] != null) { ConfigERPInfo.ErroresPath = Row["ErroresPath"].ToString(); }
                    if (Row["ExitososPath"] != null) { ConfigERPInfo.ExitososPath = Row["ExitososPath"].ToString(); }

                    // When a value is DBNull the property keeps its default, which is 0 for the
                    // decimals and DateTime.MinValue for the dates.
                    if (Row["DiferenciaCantidades"] != System.DBNull.Value) { ConfigERPInfo.DiferenciaCantidades = Convert.ToDecimal(Row["DiferenciaCantidades"].ToString()); }
                    if (Row["FechaEntradaVigor"] != System.DBNull.Value) { ConfigERPInfo.FechaEntradaVigor = Convert.ToDateTime(Row["FechaEntradaVigor"].ToString()); }
                    if (Row["ToleranciaEntregaPendiente"] != System.DBNull.Value) { ConfigERPInfo.ToleranciaEntregaPendiente = Convert.ToDecimal(Row["ToleranciaEntregaPendiente"].ToString()); }
                    if (Row["FechaInicioValidacion"] != System.DBNull.Value) { ConfigERPInfo.FechaInicioValidacion = Convert.ToDateTime(Row["FechaInicioValidacion"].ToString()); }
                    // Templates are only loaded for a positive Id; otherwise Plantillas keeps
                    // whatever the entity's constructor gives it.
                    if (ConfigERPInfo.Id > 0)
                    {
                        // GetDetails can return null, either for no rows or for an unknown detail
                        // table, so callers must handle null Plantillas and not just an empty
                        // list.
                        ConfigERPInfo.Plantillas = GetDetails(ConfigERPInfo.Id);
                    }
                    return ConfigERPInfo;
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
        /// Runs one query for all detail rows of the document and maps them in the order the
        /// database returns them.
        /// </summary>
        private List<CLS_ConfigPlantillaInfo> GetDetails(long Id)
        {
            try
            {
                if (!string.IsNullOrEmpty(this.DetailTableName))
                {
                    string sql = string.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", this.DetailTableName, Id);
                    DataTable dt = SqlHelper.ExecuteDatatable(sql, ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        List<CLS_ConfigPlantillaInfo> details = new List<CLS_ConfigPlantillaInfo>();

                        foreach (DataRow rw in dt.Rows)
                            details.Add(this.GetDetailObject(rw));

                        return details;
                    }

                    // No rows gives null, not an empty list. Saving such an entity again therefore
                    // sends null detail info, the same as a null Plantillas.
                    return null;

                }
                return null;

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetDetails: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Each of the three columns falls back to 0 when DBNull. Text that is not an integer, such
        /// as "3.5", makes int.Parse throw.
        /// </summary>
        private CLS_ConfigPlantillaInfo GetDetailObject(DataRow rw)
        {
            try
            {
                CLS_ConfigPlantillaInfo Plantilla = new CLS_ConfigPlantillaInfo
                {
                    IdPlantilla = rw["IdPlantilla"] != System.DBNull.Value ? int.Parse(rw["IdPlantilla"].ToString()) : 0,
                    DiasMinimo = rw["DMinimo"] != System.DBNull.Value ? int.Parse(rw["DMinimo"].ToString()) : 0,
                    DiasMaximo = rw["DMaximo"] != System.DBNull.Value ? int.Parse(rw["DMaximo"].ToString()) : 0,
                };
                return Plantilla;
            }
            catch (Exception ex)
            {
                // The message gains one prefix at each level. A bad detail value read through
                // GetEntityObject(long) surfaces as "GetEntityObjects: GetEntityObjects:
                // GetDetails: GetDetailObject: ...".
                throw new Exception(string.Format("GetDetailObject: {0}", ex.Message));
            }
        }
        #endregion
    }
}
