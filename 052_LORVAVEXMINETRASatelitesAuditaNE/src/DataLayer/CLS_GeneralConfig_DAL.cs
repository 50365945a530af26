/*
 * Reads and writes the general configuration record of the book named by BookName, converting
 * between database rows and CLS_GeneralConfig_Info. A row counts as live only while its NUM_DOC
 * key is positive, and reads return the live row with the highest key. Delete retires a row by
 * negating that key in place; it does not remove the row. Insert and Update turn the info object
 * into a list of CLS_FieldValues, with booleans as "1"/"0" and enums as their integer text, and
 * pass it to the book functions. Delete, Insert, Update and IsGeneralConfigEmpty first resolve the
 * header table name through CLS_MAESTRA into the shared HeaderTableName field, and return 0 (or
 * true) without writing when that name is empty.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using BookFunctions = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions;
using BookEnums = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Keeps no open connection. Each method makes its own CLS_MAESTRA or SqlHelper call with
    /// ConnectionString, except the public GetGeneralConfigInfo, which uses the global system
    /// connection string.
    /// </summary>
    public class CLS_GeneralConfig_DAL
    {
        #region Propierties

        /// <summary>
        /// The constructor sets this from the global system connection string when that string is
        /// non-empty, and the caller may replace it. Every method except the public
        /// GetGeneralConfigInfo passes it on.
        /// </summary>
        public string ConnectionString { get; set; }
        /// <summary>
        /// Scratch state. IsGeneralConfigEmpty, Delete, Update and Insert each overwrite it with
        /// the resolved header table name and check it within the same call. Calls made at the same
        /// time on one instance therefore share this field.
        /// </summary>
        private string HeaderTableName = String.Empty;
        /// <summary>
        /// Key column used by the read query and the row mapper. IsGeneralConfigEmpty, Delete and
        /// UpdateFieldVisualizarResumen write NUM_DOC as literal text, so renaming this constant
        /// alone would not change those queries.
        /// </summary>
        private const string FieldTableId = "NUM_DOC";
        /// <summary>
        /// Serves as the book identifier passed to CLS_MAESTRA and the book functions.
        /// GetGeneralConfigInfo and UpdateFieldVisualizarResumen also use it directly as the table
        /// name in their SQL.
        /// </summary>
        public const string BookName = "SATBrowserConfig";

        #endregion

        #region Constructor

        /// <summary>
        /// Inicializa la instancia de la clase <see cref="CLS_GeneralConfig_DAL"/>
        /// </summary>
        public CLS_GeneralConfig_DAL()
        {
            // When the global system connection string is null or empty, ConnectionString stays
            // null, and that null is what later reaches CLS_MAESTRA and SqlHelper.
            if (!String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
            {
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            }
        }

        #endregion

        /// <summary>
        /// Obtiene toda la informacion de Configuracion General
        /// </summary>
        /// <returns><see cref="CLS_GeneralConfig_Info"/></returns>
        public CLS_GeneralConfig_Info GetGeneralConfigInfo()
        {
            // Picks the live row with the highest key: for rows with NUM_DOC 3, 7 and -2, the
            // filter drops -2 and the descending order returns 7. The query uses BookName as the
            // table and runs on the global system connection string, not on the resolved header
            // table or the ConnectionString property.
            DataTable dtbGeneralConfig = SqlHelper.ExecuteDatatable(String.Format("select top 1 *"
                                                                     + " from {1} where {0} > 0 order by {0} desc;",
                                                                     FieldTableId, BookName), PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
            // A null result or an empty table returns null, not an exception, so every caller has
            // to check the returned value for null.
            if (dtbGeneralConfig != null && dtbGeneralConfig.Rows.Count > 0)
            {
                // The private overload receives a row here only after the count check, so its
                // null-row branch is never reached through this path.
                return GetGeneralConfigInfo(dtbGeneralConfig.Rows[0]);
            }
            return null;
        }

        /// <summary>
        /// Carga la informacion de configuracion general desde un registro de datos
        /// </summary>
        /// <param name="row">Registro data donde se cargan los datos</param>
        /// <returns>CLS_GeneralConfig_Info</returns>
        private CLS_GeneralConfig_Info GetGeneralConfigInfo(DataRow row)
        {
            // A null row skips all the mapping below and falls to the ArgumentNullException at the
            // end of the method.
            if (row != null)
            {
                CLS_GeneralConfig_Info GeneralConfigInfo = new CLS_GeneralConfig_Info();
                // Text columns go through ToString, so a null column reaches the info object as an
                // empty string rather than null.
                GeneralConfigInfo.TipoFecha = row["TipoFecha"].ToString();
                // The key must hold a value: Convert.ToInt32 throws on DBNull. An info object
                // built here carries the key of the row it came from, which Update later uses as
                // its target.
                GeneralConfigInfo.Id = Convert.ToInt32(row[FieldTableId]);
                GeneralConfigInfo.FolderFacturasEmitidas = row["dirfacEmitidas"].ToString();
                GeneralConfigInfo.FolderFacturasRecibidas = row["dirfacRecibidas"].ToString();
                GeneralConfigInfo.FolderRetencionesEmitidas = row["dirRetEmitidas"].ToString();
                GeneralConfigInfo.FolderRetencionesRecibidas = row["dirRetRecibidas"].ToString();
                GeneralConfigInfo.ImportErrorPath = row["dirError"].ToString();
                GeneralConfigInfo.ImportProcessedPath = row["dirProcessed"].ToString();
                GeneralConfigInfo.ImportXMLPath = row["dirImport"].ToString();
                // This flag and every flag after it reads as false when the column is null.
                // Otherwise it goes through Convert.ToBoolean, which, for a numeric column, turns
                // 0 into false and any other number into true.
                GeneralConfigInfo.AutoImmportClient = (row["importClient"] != DBNull.Value && Convert.ToBoolean(row["importClient"]));
                GeneralConfigInfo.AutoImmportProduct = (row["importProduct"] != DBNull.Value && Convert.ToBoolean(row["importProduct"]));
                GeneralConfigInfo.AutoImmportSupplier = (row["importSupplier"] != DBNull.Value && Convert.ToBoolean(row["importSupplier"]));
                GeneralConfigInfo.AutoImmportTrabajador = row["importTrabajador"] != DBNull.Value && Convert.ToBoolean(row["importTrabajador"]);
                GeneralConfigInfo.AutoImportSupplierProduct = (row["importSupplierProduct"] != DBNull.Value && Convert.ToBoolean(row["importSupplierProduct"]));
                GeneralConfigInfo.AutoImportTrabajadorProduct = (row["importTrabajadorProduct"] != DBNull.Value && Convert.ToBoolean(row["importTrabajadorProduct"]));
                GeneralConfigInfo.MostrarImpuestos = (row["MostrarImpuestos"] != DBNull.Value && Convert.ToBoolean(row["MostrarImpuestos"]));
                GeneralConfigInfo.MostrarImpuestosSum = (row["MostrarImpuestosSum"] != DBNull.Value && Convert.ToBoolean(row["MostrarImpuestosSum"]));
                GeneralConfigInfo.MostrarImpuestosDet = (row["MostrarImpuestosDet"] != DBNull.Value && Convert.ToBoolean(row["MostrarImpuestosDet"]));
                // Decrypt runs on the trimmed stored text. If the result is null or empty, the
                // stored text is kept unchanged; otherwise the decrypted text is used. Decrypt is
                // called twice for the same input in this branch.
                if (String.IsNullOrEmpty(PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(row["ContrasenaSAT"].ToString().Trim())))
                { GeneralConfigInfo.ContrasenaSAT = row["ContrasenaSAT"].ToString().Trim(); }
                else
                { GeneralConfigInfo.ContrasenaSAT = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(row["ContrasenaSAT"].ToString().Trim()); }
                // Unlike the folder paths above, this value is trimmed before it is stored in the
                // info object.
                GeneralConfigInfo.FormatOutputName = row["FormatOutputName"].ToString().Trim();
                GeneralConfigInfo.ImportarZalbeno = row["ImportarZalbeno"] != DBNull.Value && Convert.ToBoolean(row["ImportarZalbeno"]);
                GeneralConfigInfo.IDProyZalbeno = row["IDProyZalbeno"].ToString();
                // IntervalDays, PartDay1 and PartDay2 have no null check. A null column becomes an
                // empty string, Int32.Parse throws FormatException, and the whole mapping fails
                // for that row.
                GeneralConfigInfo.IntervalDays = Int32.Parse(row["IntervalDays"].ToString().Trim());
                GeneralConfigInfo.TryMonth = row["TryMonth"] != DBNull.Value && Convert.ToBoolean(row["TryMonth"]);
                GeneralConfigInfo.PartDay1 = Int32.Parse(row["PartDay1"].ToString().Trim());
                GeneralConfigInfo.PartDay2 = Int32.Parse(row["PartDay2"].ToString().Trim());
                // A null download frequency falls back to 0 instead of throwing, so 0 cannot be
                // told apart from "not set".
                if (row["frecuenciaDescarga"] != DBNull.Value)
                    GeneralConfigInfo.frecuenciaDescarga = Int32.Parse(row["frecuenciaDescarga"].ToString().Trim());
                else
                    GeneralConfigInfo.frecuenciaDescarga = 0;
                // Enum.Parse accepts either a member name or the numeric text that Insert and
                // Update store. A stored 2 parses to the member whose value is 2, and a number
                // matching no member still parses, to an unnamed value. A null column gives
                // Preguntar.
                GeneralConfigInfo.descargaAutomatica = row["descargaAutomatica"] != DBNull.Value ? (CLS_GeneralConfig_Info.TipoDescarga)Enum.Parse(typeof(CLS_GeneralConfig_Info.TipoDescarga), row["descargaAutomatica"].ToString().Trim()) : CLS_GeneralConfig_Info.TipoDescarga.Preguntar;
                // Same parsing as the download mode. A null import mode gives Automatica, and on
                // the next line a null monitor mode gives Automatico.
                GeneralConfigInfo.ImportacionAutomatica = row["ImportacionAutomatica"] != DBNull.Value ? (CLS_GeneralConfig_Info.TipoImportacion)Enum.Parse(typeof(CLS_GeneralConfig_Info.TipoImportacion), row["ImportacionAutomatica"].ToString().Trim()) : CLS_GeneralConfig_Info.TipoImportacion.Automatica;
                GeneralConfigInfo.MonitorAutomatico = row["MonitorAutomatico"] != DBNull.Value ? (CLS_GeneralConfig_Info.TipoMonitor)Enum.Parse(typeof(CLS_GeneralConfig_Info.TipoMonitor), row["MonitorAutomatico"].ToString().Trim()) : CLS_GeneralConfig_Info.TipoMonitor.Automatico;
                GeneralConfigInfo.VisualizarInmediatamente = row["VisualizarInmediatamente"] != DBNull.Value && Convert.ToBoolean(row["VisualizarInmediatamente"]);
                // A null backup type defaults to Ninguna. As with the other enums, a stored
                // integer is accepted directly.
                GeneralConfigInfo.TypeBackupZip = row["TypeBackupZip"] != DBNull.Value ? (CLS_GeneralConfig_Info.TipoRespaldo)Enum.Parse(typeof(CLS_GeneralConfig_Info.TipoRespaldo), row["TypeBackupZip"].ToString().Trim()) : CLS_GeneralConfig_Info.TipoRespaldo.Ninguna;
                // DownloadZipPath is turned into an empty string on null and is not trimmed;
                // OutputPath below is handled the same way but is trimmed.
                GeneralConfigInfo.DownloadZipPath = (row["DownloadZipPath"] != DBNull.Value ? row["DownloadZipPath"].ToString() : String.Empty);
                GeneralConfigInfo.ForceAnalysis = (row["ForceAnalysis"] != DBNull.Value && Convert.ToBoolean(row["ForceAnalysis"]));
                GeneralConfigInfo.LimpiarBitacora = (row["LimpiarBitacora"] != DBNull.Value && Convert.ToBoolean(row["LimpiarBitacora"]));
                // A null day count becomes 0; any non-null value must parse as an integer or
                // Int32.Parse throws.
                GeneralConfigInfo.DiasAntiguedad = row["DiasAntiguedad"] == DBNull.Value ? 0 : Int32.Parse(row["DiasAntiguedad"].ToString().Trim());
                GeneralConfigInfo.OutputPath = row["OutputPath"] == DBNull.Value ? "" : row["OutputPath"].ToString().Trim();
                GeneralConfigInfo.VisualizarResumen = row["VisualizarResumen"] != DBNull.Value && Convert.ToBoolean(row["VisualizarResumen"]);
                GeneralConfigInfo.EstadoDeCuentaCombustible = row["EstadoDeCuentaCombustible"] != DBNull.Value && Convert.ToBoolean(row["EstadoDeCuentaCombustible"]);
                return GeneralConfigInfo;
            }
            // Thrown only for a null row. The text is passed as the exception's single string
            // argument.
            throw new ArgumentNullException("El Valor del registro especificado está vacio.");
        }

        /// <summary>
        /// Indica si la tabla de Configuracion General esta vacia
        /// </summary>
        /// <returns>bool</returns>
        public bool IsGeneralConfigEmpty()
        {
            // Every failure inside this block is caught and rethrown as a plain Exception; see the
            // catch below.
            try
            {
                //Se obtiene el nombre de la tabla que funciona como maestro para inserciones
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA dalMaestra = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                // Maps the book name to the table holding its header rows. The result overwrites
                // the shared HeaderTableName field.
                HeaderTableName = dalMaestra.GetHeaderTableName(BookName);
                // An empty name skips the query and falls through to return true, so a book whose
                // table cannot be resolved is reported as empty.
                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    // Only live rows count. A configuration retired by Delete carries a negative
                    // NUM_DOC and no longer makes the table non-empty.
                    DataTable dtbGeneralConfig = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", HeaderTableName), ConnectionString);
                    if (dtbGeneralConfig != null && dtbGeneralConfig.Rows.Count > 0)
                        return false;
                    else
                        return true;
                }
            }
            catch (Exception ex)
            {
                // Callers get only a plain Exception with the original message, not the original
                // exception type or its stack.
                throw new Exception(ex.Message);
            }
            return true;
        }

        /// <summary>
        /// Elimina un registro de general configinfo
        /// </summary>
        /// <param name="Id">Identificador del registro</param>
        /// <returns>int</returns>
        public int Delete(int Id)
        {
            try
            {
                //Se obtiene el nombre de la tabla que funciona como maestro para inserciones
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA dalMaestra = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                // Same lookup as in IsGeneralConfigEmpty. The delete statement below runs against
                // this resolved table, not against BookName.
                HeaderTableName = dalMaestra.GetHeaderTableName(BookName);
                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    // Negates the key in place: Id 5 becomes -5, and every NUM_DOC > 0 filter in
                    // this class then skips that row. SELECT @@RowCount returns the number of rows
                    // changed, 0 when no row had that key. Passing a retired key such as -5 turns
                    // it back into 5.
                    return Int32.Parse(SqlHelper.ExecuteScalar(String.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id),ConnectionString).ToString());
                }
            }
            catch (Exception ex)
            {
                // Same rethrow as in IsGeneralConfigEmpty: only the message of the original
                // failure reaches the caller.
                throw new Exception(ex.Message);
            }
            // Reached only when the header table name could not be resolved, so 0 here means no
            // statement ran.
            return 0;
        }

        /// <summary>
        /// Actualiza la informacion de un registro de configuracion general
        /// </summary>
        /// <param name="GeneralConfigInfo">Objeto qeu contiene los datos a actualizar</param>
        /// <returns>int == 1 = Todo OK </returns>
        public int Update(CLS_GeneralConfig_Info GeneralConfigInfo)
        {
            try
            {
                // A null info object skips everything and returns 0, the same value a failed
                // table-name lookup gives.
                if (GeneralConfigInfo != null)
                {
                    // Each entry pairs a column name with its value as text and a field type.
                    // Booleans are written as "1" or "0" and enums as their integer text, the
                    // forms the row mapper reads back.
                    List<CLS_FieldValues> values = new List<CLS_FieldValues>();
                    //llenado de datos
                    values.Add(new CLS_FieldValues("dirfacEmitidas", GeneralConfigInfo.FolderFacturasEmitidas, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("dirfacRecibidas", GeneralConfigInfo.FolderFacturasRecibidas, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("dirRetEmitidas", GeneralConfigInfo.FolderRetencionesEmitidas, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("dirRetRecibidas", GeneralConfigInfo.FolderRetencionesRecibidas, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("TipoFecha", GeneralConfigInfo.TipoFecha, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("dirImport", GeneralConfigInfo.ImportXMLPath, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("dirProcessed", GeneralConfigInfo.ImportProcessedPath, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("dirError", GeneralConfigInfo.ImportErrorPath, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("importClient", (GeneralConfigInfo.AutoImmportClient ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("importProduct", (GeneralConfigInfo.AutoImmportProduct ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("importSupplier", (GeneralConfigInfo.AutoImmportSupplier ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("importSupplierProduct", (GeneralConfigInfo.AutoImportSupplierProduct ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("importTrabajador", (GeneralConfigInfo.AutoImmportTrabajador ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("importTrabajadorProduct", (GeneralConfigInfo.AutoImportTrabajadorProduct ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));

                    values.Add(new CLS_FieldValues("MostrarImpuestos", (GeneralConfigInfo.MostrarImpuestos ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("MostrarImpuestosSum", (GeneralConfigInfo.MostrarImpuestosSum ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("MostrarImpuestosDet", (GeneralConfigInfo.MostrarImpuestosDet ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));

                    // The only field typed BC_CLAVE instead of BC_TEXTO. The row mapper runs this
                    // stored column through Decrypt when reading it back.
                    values.Add(new CLS_FieldValues("ContrasenaSAT", GeneralConfigInfo.ContrasenaSAT, BookEnums.FieldType.BC_CLAVE));
                    values.Add(new CLS_FieldValues("FormatOutputName", GeneralConfigInfo.FormatOutputName, BookEnums.FieldType.BC_TEXTO));

                    values.Add(new CLS_FieldValues("ImportarZalbeno", (GeneralConfigInfo.ImportarZalbeno ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("IDProyZalbeno", GeneralConfigInfo.IDProyZalbeno, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("IntervalDays", GeneralConfigInfo.IntervalDays.ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("TryMonth", (GeneralConfigInfo.TryMonth ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("PartDay1", GeneralConfigInfo.PartDay1.ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("PartDay2", GeneralConfigInfo.PartDay2.ToString(), BookEnums.FieldType.BC_NUMERICO));

                    values.Add(new CLS_FieldValues("frecuenciaDescarga", GeneralConfigInfo.frecuenciaDescarga.ToString(), BookEnums.FieldType.BC_NUMERICO));
                    // An enum member with value 1 is written as "1", which Enum.Parse in the row
                    // mapper turns back into the same member.
                    values.Add(new CLS_FieldValues("descargaAutomatica", ((int)GeneralConfigInfo.descargaAutomatica).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("ImportacionAutomatica", ((int)GeneralConfigInfo.ImportacionAutomatica).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("MonitorAutomatico", ((int)GeneralConfigInfo.MonitorAutomatico).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("VisualizarInmediatamente", (GeneralConfigInfo.VisualizarInmediatamente ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("DownloadZipPath", GeneralConfigInfo.DownloadZipPath, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("TypeBackupZip", ((int)GeneralConfigInfo.TypeBackupZip).ToString(), BookEnums.FieldType.BC_NUMERICO));

                    values.Add(new CLS_FieldValues("ForceAnalysis", (GeneralConfigInfo.ForceAnalysis ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));

                    values.Add(new CLS_FieldValues("LimpiarBitacora", (GeneralConfigInfo.LimpiarBitacora ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("DiasAntiguedad", GeneralConfigInfo.DiasAntiguedad.ToString(), BookEnums.FieldType.BC_NUMERICO));
                    // OutputPath.ToString() throws when OutputPath is null, which reaches the
                    // catch below. The other text fields are added even when null.
                    values.Add(new CLS_FieldValues("OutputPath", GeneralConfigInfo.OutputPath.ToString(), BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("VisualizarResumen", (GeneralConfigInfo.VisualizarResumen ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("EstadoDeCuentaCombustible", (GeneralConfigInfo.EstadoDeCuentaCombustible ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));

                    //Se obtiene el nombre de la tabla que funciona como maestro para inserciones, y se actualizan los datos
                    CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA dalMaestra = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                    // The resolved name is only checked for emptiness here. UpdateinBook receives
                    // BookName, not HeaderTableName.
                    HeaderTableName = dalMaestra.GetHeaderTableName(BookName);
                    if (!String.IsNullOrEmpty(HeaderTableName))
                    {
                        // Id is passed along with the values. An info object obtained from
                        // GetGeneralConfigInfo carries the NUM_DOC of the row it was read from.
                        return BookFunctions.UpdateinBook(BookName, values, null, GeneralConfigInfo.Id, ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            // 0 means nothing was sent: either the info object was null or the header table name
            // was empty.
            return 0;
        }

        /// <summary>
        /// Inserta un registro de configuracion general
        /// </summary>
        /// <param name="GeneralConfigInfo">Objeto que contiene los valores que se inseratran.</param>
        /// <returns>int == 1 = Todo OK</returns>
        public int Insert(CLS_GeneralConfig_Info GeneralConfigInfo)
        {
            try
            {
                // Builds the same column list as Update, with dirError, dirProcessed and dirImport
                // in a different order. No Id is passed, because InsertinBook takes no key
                // argument.
                if (GeneralConfigInfo != null)
                {
                    // The list contents match Update's field for field, so a column added to one
                    // method has to be added to the other and to the row mapper.
                    List<CLS_FieldValues> values = new List<CLS_FieldValues>();
                    //llenado de datos
                    values.Add(new CLS_FieldValues("dirfacEmitidas", GeneralConfigInfo.FolderFacturasEmitidas, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("dirfacRecibidas", GeneralConfigInfo.FolderFacturasRecibidas, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("dirRetEmitidas", GeneralConfigInfo.FolderRetencionesEmitidas, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("dirRetRecibidas", GeneralConfigInfo.FolderRetencionesRecibidas, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("TipoFecha", GeneralConfigInfo.TipoFecha, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("dirError", GeneralConfigInfo.ImportErrorPath, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("dirProcessed", GeneralConfigInfo.ImportProcessedPath, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("dirImport", GeneralConfigInfo.ImportXMLPath, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("importClient", (GeneralConfigInfo.AutoImmportClient ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("importProduct", (GeneralConfigInfo.AutoImmportProduct ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("importSupplier", (GeneralConfigInfo.AutoImmportSupplier ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("importSupplierProduct", (GeneralConfigInfo.AutoImportSupplierProduct ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("importTrabajador", (GeneralConfigInfo.AutoImmportTrabajador ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("importTrabajadorProduct", (GeneralConfigInfo.AutoImportTrabajadorProduct ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    
                    values.Add(new CLS_FieldValues("MostrarImpuestos", (GeneralConfigInfo.MostrarImpuestos ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("MostrarImpuestosSum", (GeneralConfigInfo.MostrarImpuestosSum ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("MostrarImpuestosDet", (GeneralConfigInfo.MostrarImpuestosDet ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));

                    // Written with BC_CLAVE as in Update; the row mapper decrypts this column on
                    // read.
                    values.Add(new CLS_FieldValues("ContrasenaSAT", GeneralConfigInfo.ContrasenaSAT, BookEnums.FieldType.BC_CLAVE));
                    values.Add(new CLS_FieldValues("FormatOutputName", GeneralConfigInfo.FormatOutputName, BookEnums.FieldType.BC_TEXTO));

                    values.Add(new CLS_FieldValues("ImportarZalbeno", (GeneralConfigInfo.ImportarZalbeno ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("IDProyZalbeno", GeneralConfigInfo.IDProyZalbeno, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("IntervalDays", GeneralConfigInfo.IntervalDays.ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("TryMonth", (GeneralConfigInfo.TryMonth ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("PartDay1", GeneralConfigInfo.PartDay1.ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("PartDay2", GeneralConfigInfo.PartDay2.ToString(), BookEnums.FieldType.BC_NUMERICO));

                    values.Add(new CLS_FieldValues("frecuenciaDescarga", GeneralConfigInfo.frecuenciaDescarga.ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("descargaAutomatica", ((int)GeneralConfigInfo.descargaAutomatica).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("ImportacionAutomatica", ((int)GeneralConfigInfo.ImportacionAutomatica).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("MonitorAutomatico", ((int)GeneralConfigInfo.MonitorAutomatico).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("VisualizarInmediatamente", (GeneralConfigInfo.VisualizarInmediatamente ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("DownloadZipPath", GeneralConfigInfo.DownloadZipPath, BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("TypeBackupZip", ((int)GeneralConfigInfo.TypeBackupZip).ToString(), BookEnums.FieldType.BC_NUMERICO));

                    values.Add(new CLS_FieldValues("ForceAnalysis", (GeneralConfigInfo.ForceAnalysis ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("LimpiarBitacora", (GeneralConfigInfo.LimpiarBitacora ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("DiasAntiguedad", GeneralConfigInfo.DiasAntiguedad.ToString(), BookEnums.FieldType.BC_NUMERICO));
                    // As in Update, a null OutputPath makes ToString() throw before any insert
                    // takes place.
                    values.Add(new CLS_FieldValues("OutputPath", GeneralConfigInfo.OutputPath.ToString(), BookEnums.FieldType.BC_TEXTO));
                    values.Add(new CLS_FieldValues("VisualizarResumen", (GeneralConfigInfo.VisualizarResumen ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));
                    values.Add(new CLS_FieldValues("EstadoDeCuentaCombustible", (GeneralConfigInfo.EstadoDeCuentaCombustible ? 1 : 0).ToString(), BookEnums.FieldType.BC_NUMERICO));

                    //Se obtiene el nombre de la tabla que funciona como maestro para inserciones, y se guardan los datos
                    CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA dalMaestra = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                    HeaderTableName = dalMaestra.GetHeaderTableName(BookName);
                    // An empty table name skips the insert and ends at the return 0 below.
                    if (!String.IsNullOrEmpty(HeaderTableName))
                    {
                        // Returns whatever InsertinBook returns. GetGeneralConfigInfo reads only
                        // the live row with the highest NUM_DOC, so when several live rows exist,
                        // the key decides which one is read.
                        return BookFunctions.InsertinBook(BookName, values, null, ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {
                // Same rethrow pattern as the other methods: the caller receives a plain Exception
                // with the original message only.
                throw new Exception(ex.Message);
            }
            // 0 means the info object was null or the header table name was empty.
            return 0;
        }

        public int UpdateFieldVisualizarResumen(bool Enabled)
        {
            try
            {
                // The query is built against BookName directly and only touches live rows whose
                // VisualizarResumen is NULL, setting them to 1 when Enabled is true and 0
                // otherwise. Any failure is swallowed and reported as 0.
                return Int32.Parse(SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET {1} = {2} WHERE NUM_DOC >0 AND {1} IS NULL; SELECT @@RowCount ", BookName, "VisualizarResumen", (Enabled ? 1 : 0)), ConnectionString).ToString());
            }
            catch
            {
                // A 0 from this branch looks the same as a successful run that changed no rows.
                return 0;
            }
        }
    }
}
