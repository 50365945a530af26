/*
 * Stores and reads SAT request records in the header table of the book named by BookName. The
 * constructor resolves a connection string and that table's name once. Insert and Update pass a
 * list of column values to the book insert and update functions. Most reads build SQL text against
 * the table, run it through SqlHelper and map each row through GetEntityObject(DataRow) or
 * GetEntityObject02. Delete negates NUM_DOC, which is why most queries filter on NUM_DOC > 0, and
 * methods given their own connection string look the table name up again in that database.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.DataAccess;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects.Permissions;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;

namespace SATProcessCore.DataLayer.SATWSProcess
{
    // Solicitudes.
    public class CLS_Solicitud_DAL {
        #region Atributos

        /// <summary>
        /// Book key used in three places: to resolve the header table in the constructor, to
        /// resolve it again in every method that takes its own connection string, and as the book
        /// argument to InsertinBook and UpdateinBook. Changing it moves all of these together,
        /// including the lookups done against other databases.
        /// </summary>
        public const string BookName = "SATProcessRequest";

        /// <summary>
        /// Per-instance lock taken by most methods around their query. It serializes calls made
        /// through one CLS_Solicitud_DAL only. Two instances, or one instance and a direct
        /// SqlHelper call, can still run statements against the same table at the same time.
        /// </summary>
        private readonly object LockObject = new object();

        /// <summary>
        /// Set by the constructor and used by GetSolicitudes to resolve the "SolicitudUsuario"
        /// header table. It stays null when the constructor returns early, so GetSolicitudes then
        /// fails on its first line and rethrows with its prefix.
        /// </summary>
        public LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDAL;

        /// <summary>
        /// Resolved once in the constructor and concatenated into the SQL text of most methods.
        /// Changing ConnectionString later does not refresh it. When the constructor returns early
        /// it stays null, and the methods that check it throw their "not found" exception instead
        /// of running a query.
        /// </summary>
        private string HeaderTableName;

        /// <summary>
        /// Only the constructor uses it, to resolve HeaderTableName through
        /// GetHeaderTableName(BookName).
        /// </summary>
        public CLS_SQLFunctions SQLFunctions;

        /// <summary>
        /// Default connection for every method that has no connection parameter. It can be
        /// reassigned after construction, but HeaderTableName and MaestraDAL keep the values
        /// resolved from the first connection string.
        /// </summary>
        public string ConnectionString { get; set; }

        #endregion

        #region Constructores

        /// <summary>
        /// The global system connection string is checked before the argument. When it is empty,
        /// the constructor returns with every field unset, even if a non-empty ConnectionString was
        /// passed. An argument that is null, empty or only whitespace falls back to the global
        /// value.
        /// </summary>
        public CLS_Solicitud_DAL(string ConnectionString = "") {

            if (string.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
                return;

            if(string.IsNullOrWhiteSpace(ConnectionString))
                this.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
            else
                this.ConnectionString = ConnectionString;

            // MaestraDAL and SQLFunctions are built only after this.ConnectionString has its final
            // value, so both point at the same database as the queries.
            MaestraDAL = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = this.ConnectionString };
            SQLFunctions = new CLS_SQLFunctions(this.ConnectionString);

            // This single lookup is the table that every method without its own connection
            // parameter reads and writes.
            HeaderTableName = SQLFunctions.GetHeaderTableName(BookName);
        }

        #endregion

        #region Métodos - CORE

        /// <summary>
        /// Escapar texto para usarlo dentro de una literal de SQL.
        /// </summary>
        /// <param name="Value">Texto a escapar.</param>
        private static string EscapeSql(string Value) {
            // Doubles each single quote so that the value can sit between quotes in the SQL text.
            // For example, AB'C becomes AB''C. A null input returns null through the
            // null-conditional operator, and string concatenation then turns that null into an
            // empty literal.
            return Value?.Replace("'", "''");
        }

        /// <summary>
        /// Insertar.
        /// </summary>
        /// <param name="SolicitudInfo">Objeto a insertar.</param>
        public int Insert(CLS_SolicitudInfo SolicitudInfo) {

            // Builds one CLS_FieldValues entry per column and returns the int that InsertinBook
            // gives back. A null SolicitudInfo throws inside the try. Every failure is rethrown
            // with the "Insert: " prefix carrying only the original message, not the original
            // exception.
            try {

                lock (LockObject) {

                    if (SolicitudInfo != null) {
                        
                        var ImportDataList = new List<CLS_FieldValues>();
                        // DateTime.ToString() with no format uses the current thread culture. The
                        // stored text therefore depends on the culture of the process that inserts
                        // the row, and GetEntityObject parses it back with DateTime.Parse under
                        // its own culture.
                        ImportDataList.Add(new CLS_FieldValues("FechaSolicitud", SolicitudInfo.FechaSolicitud.ToString(), ModEnums.FieldType.Var));
                        ImportDataList.Add(new CLS_FieldValues("FechaInicial", SolicitudInfo.FechaInicial.ToString(), ModEnums.FieldType.Var));
                        ImportDataList.Add(new CLS_FieldValues("FechaFinal", SolicitudInfo.FechaFinal.ToString(), ModEnums.FieldType.Var));
                        ImportDataList.Add(new CLS_FieldValues("RFCSolicitante", SolicitudInfo.RFCSolicitante, ModEnums.FieldType.Txt));
                        ImportDataList.Add(new CLS_FieldValues("RFCEmisor", SolicitudInfo.RFCEmisor, ModEnums.FieldType.Txt));
                        ImportDataList.Add(new CLS_FieldValues("RFCReceptor", SolicitudInfo.RFCReceptor, ModEnums.FieldType.Txt));
                        ImportDataList.Add(new CLS_FieldValues("TipoSolicitud", SolicitudInfo.TipoSolicitud, ModEnums.FieldType.Txt));
                        ImportDataList.Add(new CLS_FieldValues("IdSolicitud", SolicitudInfo.IdSolicitud, ModEnums.FieldType.Txt));
                        ImportDataList.Add(new CLS_FieldValues("CodEstatus", SolicitudInfo.CodEstatus, ModEnums.FieldType.Txt));
                        ImportDataList.Add(new CLS_FieldValues("Mensaje", LORVAVEX.EVRERA.Funciones.StringLimit(SolicitudInfo.Mensaje, 1000, "..."), ModEnums.FieldType.Txt));
                        ImportDataList.Add(new CLS_FieldValues("NumVerificaciones", SolicitudInfo.NumVerificaciones.ToString(), ModEnums.FieldType.Num));
                        // The enum is stored as its integer value. GetEntityObject turns it back
                        // with Enum.Parse on the numeric string, so renumbering the enum changes
                        // the meaning of rows already stored.
                        ImportDataList.Add(new CLS_FieldValues("EstatusAuditaNET", ((int)SolicitudInfo.EstatusAuditaNET).ToString(), ModEnums.FieldType.Num));
                        // Each flag is written as "1" or "0" with the Num type. GetEntityObject
                        // reads it back with Convert.ToBoolean on the column object, where any
                        // non-zero number gives true.
                        ImportDataList.Add(new CLS_FieldValues("ImportClients", (SolicitudInfo.ImportClients) ? "1" : "0", ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("ImportEmployes", (SolicitudInfo.ImportEmployes) ? "1" : "0", ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("ImportProducts", (SolicitudInfo.ImportProducts) ? "1" : "0", ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("ImportSuppliers", (SolicitudInfo.ImportSuppliers) ? "1" : "0", ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("ImportEmployesProduct", (SolicitudInfo.ImportEmployesProduct) ? "1" : "0", ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("ImportSuplierProduct", (SolicitudInfo.ImportSuplierProduct) ? "1" : "0", ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("Overwrite", (SolicitudInfo.Overwrite) ? "1" : "0", ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("KeepFiles", (SolicitudInfo.KeepFiles) ? "1" : "0", ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("NumeroCFDIs", SolicitudInfo.NumeroCFDIs.ToString(), ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("VerReporte", (SolicitudInfo.VerReporte) ? "1" : "0", ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("IdSolicitudUsuario", SolicitudInfo.IdSolicitudUsuario, ModEnums.FieldType.Txt));
                        // A null Padre is passed as null rather than as an empty string.
                        // GetSolicitudesSinIdSolicitud and
                        // GetCantidadSolicitudesDivididasBySolicitud treat null and '' alike, so
                        // both forms count as having no parent.
                        ImportDataList.Add(new CLS_FieldValues("Padre", SolicitudInfo.Padre == null ? null : SolicitudInfo.Padre.ToString(), ModEnums.FieldType.Txt));
                        // NivelDivision is written through string.Format. GetEntityObject reads it
                        // with Convert.ToInt32, and GetMaxLevelOfDivision takes its MAX across the
                        // child rows.
                        ImportDataList.Add(new CLS_FieldValues("NivelDivision", string.Format("{0}", SolicitudInfo.NivelDivision), ModEnums.FieldType.Num));
                        // Unlike the earlier flags, these two use the bit field type. They are
                        // still written as "1" or "0".
                        ImportDataList.Add(new CLS_FieldValues("ByWebScraping", string.Format("{0}", (SolicitudInfo.ByWebScraping ? 1 : 0)), ModEnums.FieldType.bit));
                        ImportDataList.Add(new CLS_FieldValues("SplitByMetadata", string.Format("{0}", (SolicitudInfo.SplitByMetadata ? 1 : 0)), ModEnums.FieldType.bit));

                        // The table is located by BookName inside InsertinBook, not through
                        // HeaderTableName, so Insert does not depend on the constructor's lookup
                        // having succeeded.
                        return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, ImportDataList, null, ConnectionString);
                    }
                    else
                        throw new Exception("No se recibio parametro para agregar.");
                }
            }
            catch (Exception Ex) {
                throw new Exception(string.Format("Insert: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Actualizar.
        /// </summary>
        /// <param name="SolicitudInfo">Objeto a actualizar.</param>
        public int Update(CLS_SolicitudInfo SolicitudInfo) {

            // Builds the same column list as Insert, then updates the record whose key is
            // SolicitudInfo.Id. A null argument throws inside the try and is rewrapped with only
            // its message.
            try {

                lock (LockObject) {

                    if (SolicitudInfo != null) {

                        var ImportDataList = new List<CLS_FieldValues>();
                        ImportDataList.Add(new CLS_FieldValues("FechaSolicitud", SolicitudInfo.FechaSolicitud.ToString(), ModEnums.FieldType.Var));
                        ImportDataList.Add(new CLS_FieldValues("FechaInicial", SolicitudInfo.FechaInicial.ToString(), ModEnums.FieldType.Var));
                        ImportDataList.Add(new CLS_FieldValues("FechaFinal", SolicitudInfo.FechaFinal.ToString(), ModEnums.FieldType.Var));
                        ImportDataList.Add(new CLS_FieldValues("RFCSolicitante", SolicitudInfo.RFCSolicitante, ModEnums.FieldType.Txt));
                        ImportDataList.Add(new CLS_FieldValues("RFCEmisor", SolicitudInfo.RFCEmisor, ModEnums.FieldType.Txt));
                        ImportDataList.Add(new CLS_FieldValues("RFCReceptor", SolicitudInfo.RFCReceptor, ModEnums.FieldType.Txt));
                        ImportDataList.Add(new CLS_FieldValues("TipoSolicitud", SolicitudInfo.TipoSolicitud, ModEnums.FieldType.Txt));
                        ImportDataList.Add(new CLS_FieldValues("IdSolicitud", SolicitudInfo.IdSolicitud, ModEnums.FieldType.Txt));
                        ImportDataList.Add(new CLS_FieldValues("CodEstatus", SolicitudInfo.CodEstatus, ModEnums.FieldType.Txt));
                        ImportDataList.Add(new CLS_FieldValues("Mensaje", LORVAVEX.EVRERA.Funciones.StringLimit(SolicitudInfo.Mensaje, 1000, "..."), ModEnums.FieldType.Txt));
                        ImportDataList.Add(new CLS_FieldValues("NumVerificaciones", SolicitudInfo.NumVerificaciones.ToString(), ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("EstatusAuditaNET", ((int)SolicitudInfo.EstatusAuditaNET).ToString(), ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("ImportClients", (SolicitudInfo.ImportClients) ? "1" : "0", ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("ImportEmployes", (SolicitudInfo.ImportEmployes) ? "1" : "0", ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("ImportProducts", (SolicitudInfo.ImportProducts) ? "1" : "0", ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("ImportSuppliers", (SolicitudInfo.ImportSuppliers) ? "1" : "0", ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("ImportEmployesProduct", (SolicitudInfo.ImportEmployesProduct) ? "1" : "0", ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("ImportSuplierProduct", (SolicitudInfo.ImportSuplierProduct) ? "1" : "0", ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("Overwrite", (SolicitudInfo.Overwrite) ? "1" : "0", ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("KeepFiles", (SolicitudInfo.KeepFiles) ? "1" : "0", ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("NumeroCFDIs", SolicitudInfo.NumeroCFDIs.ToString(), ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("VerReporte", (SolicitudInfo.VerReporte) ? "1" : "0", ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("IdSolicitudUsuario", SolicitudInfo.IdSolicitudUsuario, ModEnums.FieldType.Txt));
                        // Padre is passed as it stands here, so a null value goes straight to
                        // UpdateinBook.
                        ImportDataList.Add(new CLS_FieldValues("Padre", SolicitudInfo.Padre, ModEnums.FieldType.Txt));
                        ImportDataList.Add(new CLS_FieldValues("NivelDivision", string.Format("{0}", SolicitudInfo.NivelDivision), ModEnums.FieldType.Num));
                        ImportDataList.Add(new CLS_FieldValues("ByWebScraping", string.Format("{0}", (SolicitudInfo.ByWebScraping ? 1 : 0)), ModEnums.FieldType.bit));
                        ImportDataList.Add(new CLS_FieldValues("SplitByMetadata", string.Format("{0}", (SolicitudInfo.SplitByMetadata ? 1 : 0)), ModEnums.FieldType.bit));

                        // Id is the value GetEntityObject read from NUM_DOC. An object that was
                        // never loaded from a row keeps its default Id, so it must be read back
                        // before it is updated.
                        return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, ImportDataList, null, SolicitudInfo.Id, ConnectionString);
                    }
                    else
                        throw new Exception("No se recibio parametro para actualizar.");
                }
            }
            catch (Exception Ex) {
                throw new Exception(string.Format("Insert: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Looks up NUM_DOC = Id without the NUM_DOC &gt; 0 filter, so a negative Id reaches a row
        /// that Delete has negated. A missing table or an empty result throws. Mapping errors come
        /// back prefixed twice: a failure inside GetEntityObject(DataRow) reads "GetEntityObjects:
        /// GetEntityObjects: ..." after this catch adds its own prefix.
        /// </summary>
        public CLS_SolicitudInfo GetEntityObject(long Id) {

            try {
                lock (LockObject) {
                    if (!string.IsNullOrEmpty(HeaderTableName)) {

                        DataTable dt = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", HeaderTableName, Id), ConnectionString, 999);
                        if (dt != null && dt.Rows.Count > 0)
                            return GetEntityObject(dt.Rows[0]);
                        else
                            throw new Exception("Datatable vacio");
                    }
                    // This line is reached only when HeaderTableName is null or empty. In that
                    // case the SELECT is never built.
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception Ex) {
                throw new Exception(string.Format("GetEntityObjects: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Returns the first live row whose IdSolicitud equals the argument, or null when there is
        /// none. When several rows share that value, the one returned depends on the order in which
        /// the server returns rows. There is no HeaderTableName check, so a missing table shows up
        /// as a query error.
        /// </summary>
        public CLS_SolicitudInfo GetEntityObjectId(string IdSolicitud) {

            try {
                lock (LockObject) {
                    DataTable dt = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND IdSolicitud='{1}'", HeaderTableName, EscapeSql(IdSolicitud)), ConnectionString, 999);
                    if (dt != null && dt.Rows.Count > 0)
                        return GetEntityObject(dt.Rows[0]);

                    return null;
                }
            }
            catch (Exception Ex) {
                throw new Exception(string.Format("GetEntityObjects: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Works against another database. The local HeaderTableName is resolved there through a
        /// fresh CLS_MAESTRA and shadows the field. Unlike the long overload, an empty result
        /// returns null instead of throwing, and only a missing table throws.
        /// </summary>
        public CLS_SolicitudInfo GetEntityObject(int num_doc, string _ConnectionStr) {

            try {

                lock (LockObject) {

                    var HeaderTableName = (new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = _ConnectionStr }).GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(HeaderTableName)) {

                        DataTable dt = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} ;", HeaderTableName, num_doc), _ConnectionStr, 999);
                        if (dt != null && dt.Rows.Count > 0)
                            return GetEntityObject(dt.Rows[0]);

                        return null;
                    }
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception Ex) {
                throw new Exception(string.Format("GetEntityObjects: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Every column named below must exist in the row's table. The DataRow indexer throws for
        /// an unknown name, so a row from a query without one of these columns fails as a whole.
        /// Each value is copied only when it is not DBNull, so null columns keep the
        /// CLS_SolicitudInfo defaults.
        /// </summary>
        public CLS_SolicitudInfo GetEntityObject(DataRow Row) {

            try {

                if (Row != null) {
                    var dato = new CLS_SolicitudInfo();

                    // NUM_DOC goes through int.Parse of its text, so a value outside the int range
                    // throws and the whole row fails to map.
                    if (Row["NUM_DOC"] != DBNull.Value)
                        dato.Id = int.Parse(Row["NUM_DOC"].ToString());
                    // DateTime.Parse uses the current culture, which must accept the text that the
                    // database driver produces for this column.
                    if (Row["FechaSolicitud"] != DBNull.Value)
                        dato.FechaSolicitud = DateTime.Parse(Row["FechaSolicitud"].ToString());
                    if (Row["FechaInicial"] != DBNull.Value)
                        dato.FechaInicial = DateTime.Parse(Row["FechaInicial"].ToString());
                    if (Row["FechaFinal"] != DBNull.Value)
                        dato.FechaFinal = DateTime.Parse(Row["FechaFinal"].ToString());
                    if (Row["RFCSolicitante"] != DBNull.Value)
                        dato.RFCSolicitante = Row["RFCSolicitante"].ToString();
                    if (Row["RFCEmisor"] != DBNull.Value)
                        dato.RFCEmisor = Row["RFCEmisor"].ToString();
                    if (Row["RFCReceptor"] != DBNull.Value)
                        dato.RFCReceptor = Row["RFCReceptor"].ToString();
                    if (Row["TipoSolicitud"] != DBNull.Value)
                        dato.TipoSolicitud = Row["TipoSolicitud"].ToString();
                    if (Row["IdSolicitud"] != DBNull.Value)
                        dato.IdSolicitud = Row["IdSolicitud"].ToString();
                    if (Row["CodEstatus"] != DBNull.Value)
                        dato.CodEstatus = Row["CodEstatus"].ToString();
                    if (Row["Mensaje"] != DBNull.Value)
                        dato.Mensaje = Row["Mensaje"].ToString();
                    if (Row["NumVerificaciones"] != DBNull.Value)
                        dato.NumVerificaciones = int.Parse(Row["NumVerificaciones"].ToString());
                    // Enum.Parse accepts any numeric string, including numbers the enum does not
                    // define. Enum.GetName then returns null for such a value, so
                    // DescEstatusAuditaNET can end up null without any exception.
                    if (Row["EstatusAuditaNET"] != DBNull.Value) {
                        dato.EstatusAuditaNET = (SolicitudSAT.Status)Enum.Parse(typeof(SolicitudSAT.Status), Row["EstatusAuditaNET"].ToString());
                        dato.DescEstatusAuditaNET = Enum.GetName(typeof(SolicitudSAT.Status), dato.EstatusAuditaNET);
                        // Agregar prioridad en la cola si esta en espera de descarga.
                        if (dato.EstatusAuditaNET == SolicitudSAT.Status.EsperaDescarga && Row["PrioridadEnCola"] != DBNull.Value)
                            dato.DescEstatusAuditaNET += string.Format("[{0}]", Row["PrioridadEnCola"].ToString());
                    }
                    // PrioridadEnCola is read in every status, not only in EsperaDescarga.
                    // RemovePriority resets it to 0 when a request is released.
                    if (Row["PrioridadEnCola"] != DBNull.Value)
                        dato.PrioridadEnCola = int.Parse(Row["PrioridadEnCola"].ToString());
                    // Convert.ToBoolean works on the raw column object. A bit column arrives as
                    // bool and a numeric column maps non-zero to true. A text column holding "1"
                    // would throw a FormatException.
                    if (Row["ImportClients"] != DBNull.Value)
                        dato.ImportClients = Convert.ToBoolean(Row["ImportClients"]);
                    if (Row["ImportEmployes"] != DBNull.Value)
                        dato.ImportEmployes = Convert.ToBoolean(Row["ImportEmployes"]);
                    if (Row["ImportProducts"] != DBNull.Value)
                        dato.ImportProducts = Convert.ToBoolean(Row["ImportProducts"]);
                    if (Row["ImportSuppliers"] != DBNull.Value)
                        dato.ImportSuppliers = Convert.ToBoolean(Row["ImportSuppliers"]);
                    if (Row["ImportEmployesProduct"] != DBNull.Value)
                        dato.ImportEmployesProduct = Convert.ToBoolean(Row["ImportEmployesProduct"]);
                    if (Row["ImportSuplierProduct"] != DBNull.Value)
                        dato.ImportSuplierProduct = Convert.ToBoolean(Row["ImportSuplierProduct"]);
                    if (Row["Overwrite"] != DBNull.Value)
                        dato.Overwrite = Convert.ToBoolean(Row["Overwrite"]);
                    if (Row["KeepFiles"] != DBNull.Value)
                        dato.KeepFiles = Convert.ToBoolean(Row["KeepFiles"]);
                    if (Row["NumeroCFDIs"] != DBNull.Value)
                        dato.NumeroCFDIs = int.Parse(Row["NumeroCFDIs"].ToString());
                    if (Row["VerReporte"] != DBNull.Value)
                        dato.VerReporte = Convert.ToBoolean(Row["VerReporte"]);
                    if (Row["IdSolicitudUsuario"] != DBNull.Value)
                        dato.IdSolicitudUsuario = Row["IdSolicitudUsuario"].ToString();
                    // Padre is kept as text. GetSATRequestsByParentID and GetChildSATRequests
                    // compare it against IdSolicitud values.
                    if (Row["Padre"] != DBNull.Value)
                        dato.Padre = Row["Padre"].ToString();
                    // Convert.ToInt32 is used here instead of int.Parse, so a decimal or bigint
                    // column is also accepted while it fits the int range.
                    if (Row["NivelDivision"] != DBNull.Value)
                        dato.NivelDivision = Convert.ToInt32(Row["NivelDivision"]);
                    if (Row["ByWebScraping"] != DBNull.Value)
                        dato.ByWebScraping = Convert.ToBoolean(Row["ByWebScraping"]);
                    if (Row["SplitByMetadata"] != DBNull.Value)
                        dato.SplitByMetadata = Convert.ToBoolean(Row["SplitByMetadata"]);
                    return dato;
                }
                throw new Exception("No se recibio renglon para iniciar objecto");
            }
            catch (Exception Ex) {
                throw new Exception(string.Format("GetEntityObjects: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Obtener Entidad de Solicitudes.
        /// </summary>
        /// <param name="Row">Registro a convertir.</param>
        /// <returns>Objeto SolicitudInfo</returns>
        public CLS_SolicitudInfo02 GetEntityObject02(DataRow Row) {

            // Maps the same base columns as GetEntityObject into CLS_SolicitudInfo02 and adds
            // display fields derived from the status code. It does not read IdSolicitudUsuario,
            // Padre, NivelDivision, ByWebScraping or SplitByMetadata, so those stay at their
            // defaults. Every failure is rewrapped with the "GetEntityObjects: " prefix.
            try {

                if (Row != null) {
                    var dato = new CLS_SolicitudInfo02();

                    if (Row["NUM_DOC"] != DBNull.Value)
                        dato.Id = int.Parse(Row["NUM_DOC"].ToString());
                    if (Row["FechaSolicitud"] != DBNull.Value)
                        dato.FechaSolicitud = DateTime.Parse(Row["FechaSolicitud"].ToString());
                    if (Row["FechaInicial"] != DBNull.Value)
                        dato.FechaInicial = DateTime.Parse(Row["FechaInicial"].ToString());
                    if (Row["FechaFinal"] != DBNull.Value)
                        dato.FechaFinal = DateTime.Parse(Row["FechaFinal"].ToString());
                    if (Row["RFCSolicitante"] != DBNull.Value)
                        dato.RFCSolicitante = Row["RFCSolicitante"].ToString();
                    // The two RFC checks run in order, so a row with both RFCEmisor and
                    // RFCReceptor ends up "Recibidos". A row with neither leaves
                    // TipoComprobanteSolicitud unset.
                    if (Row["RFCEmisor"] != DBNull.Value) {
                        dato.RFCEmisor = Row["RFCEmisor"].ToString();
                        dato.TipoComprobanteSolicitud = "Emitidos";
                    }
                    if (Row["RFCReceptor"] != DBNull.Value) {
                        dato.RFCReceptor = Row["RFCReceptor"].ToString();
                        dato.TipoComprobanteSolicitud = "Recibidos";
                    }
                    if (Row["TipoSolicitud"] != DBNull.Value)
                        dato.TipoSolicitud = Row["TipoSolicitud"].ToString();
                    if (Row["IdSolicitud"] != DBNull.Value)
                        dato.IdSolicitud = Row["IdSolicitud"].ToString();
                    if (Row["CodEstatus"] != DBNull.Value)
                        dato.CodEstatus = Row["CodEstatus"].ToString();
                    if (Row["Mensaje"] != DBNull.Value)
                        dato.Mensaje = Row["Mensaje"].ToString();
                    if (Row["NumVerificaciones"] != DBNull.Value)
                        dato.NumVerificaciones = int.Parse(Row["NumVerificaciones"].ToString());
                    if (Row["EstatusAuditaNET"] != DBNull.Value) {

                        // The stored code is converted with Convert.ToInt32 on its text, so a
                        // non-numeric value throws before any field is set. Codes not listed below
                        // leave EstatusGeneral and ColorStatus unset, while the enum parse after
                        // the switch still runs.
                        switch (Convert.ToInt32(Row["EstatusAuditaNET"].ToString())) {
                            // Group A with WHITE takes codes 0, 1 and 2. The letter prefix on each
                            // label makes an alphabetical sort order the four groups A to D.
                            case 0:
                                dato.EstatusGeneral = "A) Solicitudes Enviadas";
                                dato.ColorStatus = "WHITE";
                                break;
                            case 1:
                                dato.EstatusGeneral = "A) Solicitudes Enviadas";
                                dato.ColorStatus = "WHITE";
                                break;
                            case 2:
                                dato.EstatusGeneral = "A) Solicitudes Enviadas";
                                dato.ColorStatus = "WHITE";
                                break;
                            // Group B with YELLOW takes codes 3, 7, 8, 9, 10, 15, 16, 17 and 20.
                            // For example, a row with code 20 gets "B) En Proceso" and YELLOW.
                            case 3:
                                dato.EstatusGeneral = "B) En Proceso";
                                dato.ColorStatus = "YELLOW";
                                break;
                            case 20:
                                dato.EstatusGeneral = "B) En Proceso";
                                dato.ColorStatus = "YELLOW";
                                break;
                            case 10:
                                dato.EstatusGeneral = "B) En Proceso";
                                dato.ColorStatus = "YELLOW";
                                break;
                            case 7:
                                dato.EstatusGeneral = "B) En Proceso";
                                dato.ColorStatus = "YELLOW";
                                break;
                            case 8:
                                dato.EstatusGeneral = "B) En Proceso";
                                dato.ColorStatus = "YELLOW";
                                break;
                            case 9:
                                dato.EstatusGeneral = "B) En Proceso";
                                dato.ColorStatus = "YELLOW";
                                break;
                            case 15:
                                dato.EstatusGeneral = "B) En Proceso";
                                dato.ColorStatus = "YELLOW";
                                break;
                            case 17:
                                dato.EstatusGeneral = "B) En Proceso";
                                dato.ColorStatus = "YELLOW";
                                break;
                            case 16:
                                dato.EstatusGeneral = "B) En Proceso";
                                dato.ColorStatus = "YELLOW";
                                break;
                            // Group C with GREEN takes only codes 11 and 19.
                            case 11:
                                dato.EstatusGeneral = "C) Finalizado";
                                dato.ColorStatus = "GREEN";
                                break;
                            case 19:
                                dato.EstatusGeneral = "C) Finalizado";
                                dato.ColorStatus = "GREEN";
                                break;
                            // Group D with RED takes codes 4, 5, 6, 12, 13, 14, 18 and 21. This
                            // list is matched exactly, with no range test, so a new error code
                            // needs its own case here.
                            case 4:
                                dato.EstatusGeneral = "D) Con Errores";
                                dato.ColorStatus = "RED";
                                break;
                            case 5:
                                dato.EstatusGeneral = "D) Con Errores";
                                dato.ColorStatus = "RED";
                                break;
                            case 6:
                                dato.EstatusGeneral = "D) Con Errores";
                                dato.ColorStatus = "RED";
                                break;
                            case 12:
                                dato.EstatusGeneral = "D) Con Errores";
                                dato.ColorStatus = "RED";
                                break;
                            case 13:
                                dato.EstatusGeneral = "D) Con Errores";
                                dato.ColorStatus = "RED";
                                break;
                            case 14:
                                dato.EstatusGeneral = "D) Con Errores";
                                dato.ColorStatus = "RED";
                                break;
                            case 18:
                                dato.EstatusGeneral = "D) Con Errores";
                                dato.ColorStatus = "RED";
                                break;
                            case 21:
                                dato.EstatusGeneral = "D) Con Errores";
                                dato.ColorStatus = "RED";
                                break;
                        }

                        // Estatus
                        dato.EstatusAuditaNET = (CLS_SolicitudInfo02.Estatus)Enum.Parse(typeof(CLS_SolicitudInfo02.Estatus), Row["EstatusAuditaNET"].ToString());
                        // Descripción del Estatus
                        dato.DescEstatusAuditaNET = Enum.GetName(typeof(CLS_SolicitudInfo02.Estatus), dato.EstatusAuditaNET);
                        // Agregar prioridad en la cola si esta en espera de descarga.
                        if (dato.EstatusAuditaNET == CLS_SolicitudInfo02.Estatus.EsperaDescarga && Row["PrioridadEnCola"] != DBNull.Value)
                            dato.DescEstatusAuditaNET += string.Format("[{0}]", Row["PrioridadEnCola"].ToString());
                    }
                    // As in GetEntityObject, the priority is copied in every status. It is also
                    // appended to the description only for EsperaDescarga.
                    if (Row["PrioridadEnCola"] != DBNull.Value)
                        dato.PrioridadEnCola = int.Parse(Row["PrioridadEnCola"].ToString());
                    if (Row["ImportClients"] != DBNull.Value)
                        dato.ImportClients = Convert.ToBoolean(Row["ImportClients"]);
                    if (Row["ImportEmployes"] != DBNull.Value)
                        dato.ImportEmployes = Convert.ToBoolean(Row["ImportEmployes"]);
                    if (Row["ImportProducts"] != DBNull.Value)
                        dato.ImportProducts = Convert.ToBoolean(Row["ImportProducts"]);
                    if (Row["ImportSuppliers"] != DBNull.Value)
                        dato.ImportSuppliers = Convert.ToBoolean(Row["ImportSuppliers"]);
                    if (Row["ImportEmployesProduct"] != DBNull.Value)
                        dato.ImportEmployesProduct = Convert.ToBoolean(Row["ImportEmployesProduct"]);
                    if (Row["ImportSuplierProduct"] != DBNull.Value)
                        dato.ImportSuplierProduct = Convert.ToBoolean(Row["ImportSuplierProduct"]);
                    if (Row["Overwrite"] != DBNull.Value)
                        dato.Overwrite = Convert.ToBoolean(Row["Overwrite"]);
                    if (Row["KeepFiles"] != DBNull.Value)
                        dato.KeepFiles = Convert.ToBoolean(Row["KeepFiles"]);
                    if (Row["NumeroCFDIs"] != DBNull.Value)
                        dato.NumeroCFDIs = int.Parse(Row["NumeroCFDIs"].ToString());
                    if (Row["VerReporte"] != DBNull.Value)
                        dato.VerReporte = Convert.ToBoolean(Row["VerReporte"]);
                    return dato;
                }
                throw new Exception("No se recibio renglon para iniciar objecto");
            }
            catch (Exception Ex) {
                throw new Exception(string.Format("GetEntityObjects: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Turns the status array into an OR group joined to the live-row filter. For example, {3,
        /// 11} produces " EstatusAuditaNET=3   OR EstatusAuditaNET=11 " inside AND ( ). An empty
        /// array adds no filter and returns every live row. A null array throws in the foreach and
        /// is rewrapped.
        /// </summary>
        public List<CLS_SolicitudInfo> GetEntityObjectByEstatus(int[] Estatus) {

            try {
                lock (LockObject) {
                    if (!string.IsNullOrEmpty(HeaderTableName)) {
                        List<CLS_SolicitudInfo> result = new List<CLS_SolicitudInfo>();
                        string strQuery = string.Format("SELECT * FROM {0} WHERE NUM_DOC>0 ", HeaderTableName);
                        // Status
                        string strFilterEstatus = string.Empty;
                        // The connector is chosen by whether the filter text is still empty, so
                        // only the first item goes without "OR".
                        foreach (int EstatusItem in Estatus)
                            strFilterEstatus += string.Format(" {2} {0}={1} ", "EstatusAuditaNET", EstatusItem, string.IsNullOrEmpty(strFilterEstatus) ? string.Empty : "OR");
                        if (!string.IsNullOrEmpty(strFilterEstatus))
                            strQuery += string.Format("AND ({0})", strFilterEstatus);
                        // The values are ints formatted into the text, so no quoting is needed.
                        // Each row is mapped through GetEntityObject, and one bad row fails the
                        // whole call.
                        DataTable dt = SqlHelper.ExecuteDatatable(strQuery, ConnectionString, 999);
                        if (dt != null) {
                            foreach (DataRow row in dt.Rows)
                                result.Add(GetEntityObject(row));
                        }
                        return result;
                    }
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception Ex) {
                throw new Exception(string.Format("GetEntityObjectByEstatus: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Obtener solicitudes por estatus.
        /// </summary>
        /// <param name="Estatus">Identificador de Estatus.</param>
        public List<CLS_SolicitudInfo02> GetEntityObjectByEstatus02(int[] Estatus) {

            // Same query construction as GetEntityObjectByEstatus, but each row is mapped through
            // GetEntityObject02 and so carries the grouped EstatusGeneral and ColorStatus fields.
            try {
                lock (LockObject) {
                    if (!string.IsNullOrEmpty(HeaderTableName)) {
                        List<CLS_SolicitudInfo02> result = new List<CLS_SolicitudInfo02>();
                        string strQuery = string.Format("SELECT * FROM {0} WHERE NUM_DOC>0 ", HeaderTableName);
                        // Status
                        string strFilterEstatus = string.Empty;
                        foreach (int EstatusItem in Estatus)
                            strFilterEstatus += string.Format(" {2} {0}={1} ", "EstatusAuditaNET", EstatusItem, string.IsNullOrEmpty(strFilterEstatus) ? string.Empty : "OR");
                        if (!string.IsNullOrEmpty(strFilterEstatus))
                            strQuery += string.Format("AND ({0})", strFilterEstatus);
                        DataTable dt = SqlHelper.ExecuteDatatable(strQuery, ConnectionString, 999);
                        if (dt != null) {
                            foreach (DataRow row in dt.Rows)
                                result.Add(GetEntityObject02(row));
                        }
                        return result;
                    }
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception Ex) {
                throw new Exception(string.Format("GetEntityObjectByEstatus: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Obtener solicitudes por definidas entre 2 fechas.
        /// </summary>
        /// <param name="_start">Fecha inicial.</param>
        /// <param name="_end">Fecha final.</param>
        public List<CLS_SolicitudInfo> GetEntityObjectByRank(DateTime _start, DateTime _end) {

            // Both bounds are inclusive and compare FechaSolicitud with ToString("s") text in the
            // sortable yyyy-MM-ddTHH:mm:ss pattern. An _end at midnight therefore leaves out
            // requests made later on that day. An empty table yields an empty list.
            try {
                lock (LockObject) {
                    if (!string.IsNullOrEmpty(HeaderTableName)) {
                        List<CLS_SolicitudInfo> result = new List<CLS_SolicitudInfo>();
                        DataTable dt = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC>0 AND {1}>='{2}' AND {1}<='{3}'",
                            HeaderTableName, "FechaSolicitud", _start.ToString("s"), _end.ToString("s")),
                            ConnectionString, 999);

                        if (dt != null) {
                            foreach (DataRow row in dt.Rows)
                                result.Add(GetEntityObject(row));
                        }
                        return result;
                    }
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }

            }
            catch (Exception Ex) {
                throw new Exception(string.Format("GetEntityObjectByEstatus: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Actualizar de prioridad en cola de descarga.
        /// </summary>
        /// <param name="_SolicitudInfo">Solicitud a priorizar.</param>
        public int SetPriority(CLS_SolicitudInfo _SolicitudInfo) {

            // One T-SQL batch inside a transaction sets the request's PrioridadEnCola to the
            // table-wide MAX plus 1 and its status to the object's EstatusAuditaNET, then selects
            // the new priority. The caller must set the status before calling. MAX runs over all
            // rows, including negated ones. If every priority is NULL, NULL+1 stays NULL and the
            // DBNull check returns 0.
            try {

                lock (LockObject) {

                    // The CATCH block rolls back without raising an error, so a failed update does
                    // not reach the C# catch. It shows up only as a missing or empty result, which
                    // the checks below turn into 0.
                    DataTable dtResult = SqlHelper.ExecuteDatatable(string.Empty
                        + string.Format("BEGIN TRY {0}", "\n")
                        + string.Format("  BEGIN TRANSACTION {0}", "\n")
                        + string.Format("      UPDATE {0} SET {1}=(SELECT MAX({1})+1 FROM {0}), {2}={3} WHERE NUM_DOC={4} {5}",
                        HeaderTableName, "PrioridadEnCola", "EstatusAuditaNET", (int)_SolicitudInfo.EstatusAuditaNET, _SolicitudInfo.Id, "\n")
                        + string.Format("      SELECT {1} FROM {0} WHERE NUM_DOC={2} {3}",
                        HeaderTableName, "PrioridadEnCola", _SolicitudInfo.Id, "\n")
                        + string.Format("  COMMIT TRANSACTION {0}", "\n")
                        + string.Format("END TRY {0}", "\n")
                        + string.Format("BEGIN CATCH {0}", "\n")
                        + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n")
                        + string.Format("END CATCH {0}", "\n")
                        , ConnectionString, 999);


                    if (dtResult == null)
                        return 0;
                    if (dtResult.Rows.Count == 0)
                        return 0;

                    // Example: if the highest priority in the table is 7, the request gets 8 and 8
                    // is returned. A result of 0 means no priority was assigned.
                    return dtResult.Rows[0][0] == DBNull.Value ? 0 : Convert.ToInt32(dtResult.Rows[0][0]);
                }
            }
            catch (Exception Ex) {
                throw new Exception(string.Format("UpdateAllPriority: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// If Num_Doc matches no row, the subquery yields NULL, no priority compares greater than
        /// NULL, and both updates change nothing. The shift is applied whatever status the released
        /// request itself is in. As in SetPriority, a failure inside the batch is rolled back
        /// without raising.
        /// </summary>
        public void RemovePriority(int Num_Doc) {

            try {
                lock (LockObject) {

                    // Releasing a request shifts every request in EsperaDescarga or EsperaRecuperacion
                    // queued behind it down by one and then sets its priority to 0. For example,
                    // releasing 3 of priorities 3, 4 and 5 leaves 3 and 4.
                    SqlHelper.ExecuteNonQuery(string.Empty
                        + string.Format("BEGIN TRY {0}", "\n")
                        + string.Format("  BEGIN TRANSACTION {0}", "\n")
                        + string.Format("      UPDATE {0} SET {1}={1}-1 WHERE ({2} = {3} OR {2} = {4}) AND {1} > (SELECT {1} FROM {0} WHERE NUM_DOC={5}) {6}",
                        HeaderTableName, "PrioridadEnCola", "EstatusAuditaNET", (int)SolicitudSAT.Status.EsperaDescarga, (int)SolicitudSAT.Status.EsperaRecuperacion, Num_Doc, "\n")
                        + string.Format("      UPDATE {0} SET {1}=0 WHERE NUM_DOC={2} {3}",
                        HeaderTableName, "PrioridadEnCola", Num_Doc, "\n")
                        + string.Format("  COMMIT TRANSACTION {0}", "\n")
                        + string.Format("END TRY {0}", "\n")
                        + string.Format("BEGIN CATCH {0}", "\n")
                        + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n")
                        + string.Format("END CATCH {0}", "\n")
                        , ConnectionString, 999);
                }
            }
            catch (Exception Ex) {
                throw new Exception(string.Format("RemovePriority: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Identificar si la solicitud existe en proceso.
        /// </summary>
        /// <param name="SolicitudInfo">Solicitud a validar.</param>
        /// <returns>NUM_DOC de la solicitud en uso, cero si no existe.</returns>
        public int SolicitudExist(CLS_SolicitudInfo SolicitudInfo) {

            // Looks for a request in one of five statuses that matches the given one field by
            // field, and returns the NUM_DOC of the first match or 0. SolicitudInfo must not be
            // null, because its fields are read while the text is built. The rethrow keeps the
            // original exception as InnerException.
            try {

                lock (LockObject) {

                    var strQuery = string.Format("SELECT {0} FROM {1} WHERE NUM_DOC>0", "NUM_DOC", HeaderTableName);

                    // Estatus Validos: Enviada (3), Descargado (11), Recibida (1), Descargado Completado (19), Finalizado (29)
                    string strFilterEstaus = string.Empty;
                    strFilterEstaus += string.Format(" AND ({0} = {1}", "EstatusAuditaNET", (int)SolicitudSAT.Status.Terminada);
                    strFilterEstaus += string.Format(" OR {0} = {1}", "EstatusAuditaNET", (int)SolicitudSAT.Status.Importada);
                    strFilterEstaus += string.Format(" OR {0} = {1}", "EstatusAuditaNET", (int)SolicitudSAT.Status.Aceptada);
                    strFilterEstaus += string.Format(" OR {0} = {1}", "EstatusAuditaNET", (int)SolicitudSAT.Status.Recuperada);
                    strFilterEstaus += string.Format(" OR {0} = {1})", "EstatusAuditaNET", (int)SolicitudSAT.Status.Finalizado);

                    // A blank optional field is left out of the filter, so it matches any stored
                    // value instead of matching only an empty column. The same holds for
                    // TipoSolicitud, RFCSolicitante and IdSolicitudUsuario.
                    if (!string.IsNullOrWhiteSpace(SolicitudInfo.RFCEmisor))
                        strFilterEstaus += string.Format(" AND {0} = '{1}' ", "RFCEmisor", EscapeSql(SolicitudInfo.RFCEmisor));

                    if (!string.IsNullOrWhiteSpace(SolicitudInfo.RFCReceptor))
                        strFilterEstaus += string.Format(" AND {0} = '{1}' ", "RFCReceptor", EscapeSql(SolicitudInfo.RFCReceptor));

                    // Validar Rango de fechas
                    strFilterEstaus += string.Format(" AND {0} = '{1}'", "FechaInicial", SolicitudInfo.FechaInicial.ToString("s"));
                    // Unlike the optional fields, both dates are always required to match exactly
                    // at second precision through the "s" format. Requests that differ only by a
                    // few seconds therefore count as different.
                    strFilterEstaus += string.Format(" AND {0} = '{1}'", "FechaFinal", SolicitudInfo.FechaFinal.ToString("s"));

                    // Validar Tipo de Solicitud
                    if (!string.IsNullOrWhiteSpace(SolicitudInfo.TipoSolicitud))
                        strFilterEstaus += string.Format(" AND {0} = '{1}'", "TipoSolicitud", EscapeSql(SolicitudInfo.TipoSolicitud));

                    // Validar RFC Solicitante
                    if (!string.IsNullOrWhiteSpace(SolicitudInfo.RFCSolicitante))
                        strFilterEstaus += string.Format(" AND {0} = '{1}'", "RFCSolicitante", EscapeSql(SolicitudInfo.RFCSolicitante));

                    if (!string.IsNullOrWhiteSpace(SolicitudInfo.IdSolicitudUsuario))
                        strFilterEstaus += string.Format(" AND {0} = '{1}'", "IdSolicitudUsuario", EscapeSql(SolicitudInfo.IdSolicitudUsuario));

                    // By this point the filter always starts with the status group, so the append
                    // always happens.
                    if (!string.IsNullOrWhiteSpace(strFilterEstaus))
                        strQuery += strFilterEstaus;

                    DataTable dt = SqlHelper.ExecuteDatatable(strQuery, ConnectionString, 999);

                    // With no ORDER BY, when several rows match, which NUM_DOC is returned depends
                    // on the server.
                    return dt.Rows.Count > 0 ? Convert.ToInt32(dt.Rows[0]["NUM_DOC"].ToString()) : 0;
                }
            }
            catch (Exception Ex) {
                throw new Exception("SolicitudExist: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Obtener una solicitud por su Id de solicitud o su Id de solicitud de usuario.
        /// </summary>
        /// <param name="guid">Id de la solicitud.</param>
        internal CLS_SolicitudInfo GetByIdGenero(string guid) {

            // A T-SQL IF first counts live rows whose IdSolicitud equals guid. If there are any,
            // those rows are returned. Otherwise the rows whose IdSolicitudUsuario equals guid are
            // returned. A value present as both kinds of id therefore resolves to the IdSolicitud
            // match. Only the first row is mapped, and null is returned when neither id matches.
            try {

                lock (LockObject) {
                    StringBuilder strQuery = new StringBuilder();
                    
                    // The same escaped value is used in both the IF test and the SELECT. This
                    // keeps the chosen branch consistent with the rows it returns.
                    strQuery.AppendLine("if(select count(NUM_DOC) from " + HeaderTableName+ " where NUM_DOC>0 AND IdSolicitud='" + EscapeSql(guid) + "')>0");
                    strQuery.AppendLine("begin");
                    strQuery.AppendLine("   select * from " + HeaderTableName + " where NUM_DOC>0 AND IdSolicitud='" + EscapeSql(guid) + "'"); 
                    strQuery.AppendLine("end");
                    strQuery.AppendLine("else");
                    strQuery.AppendLine("begin");
                    strQuery.AppendLine("   select * from " + HeaderTableName + " where NUM_DOC>0 AND IdSolicitudUsuario='" + EscapeSql(guid) + "'");
                    strQuery.AppendLine("end");
                    var dtResult = SqlHelper.ExecuteDatatable(strQuery.ToString(), ConnectionString, 999);
                    if (dtResult != null && dtResult.Rows.Count > 0)
                        return GetEntityObject(dtResult.Rows[0]);

                    return null;
                }
            }
            catch (Exception Ex) {
                throw new Exception("GetByIdGenero: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Recopilar Solicitudes de multiples empresas.
        /// </summary>
        public List<CLS_SolicitudInfo> getSolicitudMultiEmpresa(int anio,int numbermonth,string builderConneccion) {

            // Returns the CFDI requests of one calendar month in another database. The request
            // must start on or after the first day of the month and end before the first day of
            // the next. A request that runs into the following month is left out. A month outside
            // 1 to 12 makes the DateTime constructor throw, and that is rewrapped.
            try {

                lock (LockObject) {
                    DateTime f = new DateTime(anio, numbermonth, 1);
                    // AddMonths(1) rolls the year over, so month 12 produces an upper bound in
                    // January of the next year.
                    var f1 = f.AddMonths(1);
                    List<CLS_SolicitudInfo> Result = new List<CLS_SolicitudInfo>();
                    LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDAL = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = builderConneccion };
                    var strHeaderSolicitudUsuario = MaestraDAL.GetHeaderTableName(BookName);
                    // The emptiness check and the query both use the table looked up through
                    // builderConneccion.
                    if (!string.IsNullOrEmpty(strHeaderSolicitudUsuario)) {
                        // FechaFinal uses a strict less-than against the first day of the next
                        // month. A request ending exactly at that midnight belongs to the next
                        // month.
                        DataTable dt = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND TipoSolicitud = 'CFDI' AND FechaInicial >= '{1}' AND FechaFinal < '{2}'", strHeaderSolicitudUsuario,f.ToString("yyyy/MM/dd"),f1.ToString("yyyy/MM/dd")), builderConneccion, 999);
                        foreach (DataRow nRow in dt.Rows)
                            Result.Add(GetEntityObject(nRow));
                
                        return Result;
                    }
                    // Null, not an empty list, signals that the book's table was not found in that
                    // database. An existing table with no matches returns an empty list.
                    return null;
                }
            }
            catch (Exception Ex) {
                throw new Exception("getSolicitudMultiEmpresa:" + Ex.Message);
            }
        }

        /// <summary>
        /// Recopilar Solicitudes enviadas por un usuario en especifico.
        /// </summary>
        /// <param name="idGenerico">Id de la solicitud de usuario.</param>
        /// <param name="builderConneccion">Cadena de conexion.</param>
        public List<CLS_SolicitudInfo> getSolicitudMultiEmpresabyID(string idGenerico, string builderConneccion) {

            // Reads every live row with the given IdSolicitudUsuario from another database,
            // whatever its type or status. Null means the header table was not found there, and an
            // empty list means no rows matched.
            try {

                lock (LockObject) {
                    
                    var strHeaderSolicitudUsuario = (new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = builderConneccion }).GetHeaderTableName(BookName);

                    List<CLS_SolicitudInfo> Result = new List<CLS_SolicitudInfo>();
                    if (!string.IsNullOrEmpty(strHeaderSolicitudUsuario)) {
                        DataTable dt = SqlHelper.ExecuteDatatable(string.Format("select * from {0} where NUM_DOC>0 AND IdSolicitudUsuario='{1}'", strHeaderSolicitudUsuario, EscapeSql(idGenerico)), builderConneccion, 999);
                        foreach (DataRow nRow in dt.Rows)
                            Result.Add(GetEntityObject(nRow));

                        return Result;
                    }
                    return null;
                }
            }
            catch (Exception Ex) {
                throw new Exception("getSolicitudUsuario:" + Ex.Message);
            }
        }

        /// <summary>
        /// Recopilar Solicitudes enviadas por un usuario en especifico.
        /// </summary>
        /// <param name="idGenerico">Id de la solicitud de usuario.</param>
        public List<CLS_SolicitudInfo> getSolicitudUsuario(string idGenerico) {

            // Same query as getSolicitudMultiEmpresabyID but against this instance's table and
            // connection. It returns null only when HeaderTableName is empty.
            try {

                lock (LockObject) {
                    List<CLS_SolicitudInfo> Result = new List<CLS_SolicitudInfo>();
                    if (!string.IsNullOrEmpty(HeaderTableName)) {
                        DataTable dt = SqlHelper.ExecuteDatatable(string.Format("select * from {0} where NUM_DOC>0 AND IdSolicitudUsuario='{1}'", HeaderTableName, EscapeSql(idGenerico)), ConnectionString, 999);
                        foreach (DataRow nRow in dt.Rows)
                            Result.Add(GetEntityObject(nRow));

                        return Result;
                    }
                    return null;
                }
            }
            catch (Exception Ex) {
                throw new Exception("getSolicitudUsuario:{0}", Ex);
            }
        }


        /// <summary>
        /// Obtener una solicitud CFDI por su Id de solicitud o su Id de solicitud de usuario.
        /// </summary>
        /// <param name="idGenerico">Id de la solicitud.</param>
        public CLS_SolicitudInfo getSolicitudInfobyID(string idGenerico) {

            // Same two-step lookup as GetByIdGenero, but both branches are limited to
            // TipoSolicitud 'CFDI'. If the IdSolicitud exists only on a non-CFDI row, the count is
            // 0 and the lookup falls through to IdSolicitudUsuario.
            try {

                lock (LockObject) {
                    StringBuilder sp = new StringBuilder();
                    sp.AppendLine("if(select count(NUM_DOC) from " + HeaderTableName + " where NUM_DOC>0 AND IdSolicitud='" + EscapeSql(idGenerico) + "' AND TipoSolicitud = 'CFDI')>0");
                    sp.AppendLine("begin");
                    sp.AppendLine("select * from " + HeaderTableName + " where NUM_DOC>0 AND IdSolicitud='" + EscapeSql(idGenerico) + "'  AND TipoSolicitud = 'CFDI'");
                    sp.AppendLine("end");
                    sp.AppendLine("else");
                    sp.AppendLine("begin");
                    sp.AppendLine("select * from " + HeaderTableName + " where NUM_DOC>0 AND IdSolicitudUsuario='" + EscapeSql(idGenerico) + "' AND TipoSolicitud = 'CFDI'");
                    sp.AppendLine("end");
                    var dtResult = SqlHelper.ExecuteDatatable(sp.ToString(), ConnectionString, 999);
                    if (dtResult != null && dtResult.Rows.Count > 0)
                        return GetEntityObject(dtResult.Rows[0]);

                    return null;
                }
            }
            catch (Exception Ex) {
                throw new Exception("getSolicitudInfobyID: " + Ex.Message);
            }
        }


        /// <summary>
        /// Recopilar Solicitudes con el mismo IdInterno.
        /// </summary>
        /// <param name="IdSolicitudUsuario">Id interno de la solicitud.</param>
        public List<CLS_SolicitudInfo> GetSolicitudInfoByIdInterno(string IdSolicitudUsuario) {

            // Returns every live 'Metadatos' row for one internal id. Result is created before the
            // try, but every failure rethrows, so callers never see a partial list.
            List<CLS_SolicitudInfo> Result = new List<CLS_SolicitudInfo>();

            try {

                lock (LockObject) {

                    if (string.IsNullOrEmpty(HeaderTableName))
                        throw new Exception("No se encontro encabezado de la tabla");

                    StringBuilder strQuery = new StringBuilder();
                    strQuery.AppendLine("SELECT * FROM " + HeaderTableName + " WHERE NUM_DOC > 0 AND IdSolicitudUsuario = '" + EscapeSql(IdSolicitudUsuario) + "' AND TipoSolicitud = 'Metadatos'");
                    var dtData = SqlHelper.ExecuteDatatable(strQuery.ToString(), ConnectionString, 999);
                    foreach (DataRow nRow in dtData.Rows)
                        Result.Add(GetEntityObject(nRow));
                }

                return Result;
            }
            catch (Exception Ex) {
                throw new Exception("GetSolicitudInfoByIdInterno: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Obtener una solicitud por su Id de solicitud o su Id de solicitud de usuario en un proyecto.
        /// </summary>
        /// <param name="idGenerico">Id de la solicitud.</param>
        /// <param name="BuildConnection">Cadena de conexion.</param>
        public CLS_SolicitudInfo getSolicitudInfobyIDandProject(string idGenerico, string BuildConnection) {

            // Runs the GetByIdGenero lookup on BuildConnection while using this instance's
            // HeaderTableName. The other database must therefore have a header table with the same
            // name. Null is returned when nothing matches.
            try {

                lock (LockObject) {
                    StringBuilder sp = new StringBuilder();
                    sp.AppendLine("if(select count(NUM_DOC) from " + HeaderTableName + " where NUM_DOC>0 AND IdSolicitud='" + EscapeSql(idGenerico) + "')>0");
                    sp.AppendLine("begin");
                    sp.AppendLine("select * from " + HeaderTableName + " where NUM_DOC>0 AND IdSolicitud='" + EscapeSql(idGenerico) + "'");
                    sp.AppendLine("end");
                    sp.AppendLine("else");
                    sp.AppendLine("begin");
                    sp.AppendLine("select * from " + HeaderTableName + " where NUM_DOC>0 AND IdSolicitudUsuario='" + EscapeSql(idGenerico) + "'");
                    sp.AppendLine("end");

                    var dtResult = SqlHelper.ExecuteDatatable(sp.ToString(), BuildConnection, 999);
                    if (dtResult != null && dtResult.Rows.Count > 0)
                        return GetEntityObject(dtResult.Rows[0]);

                    return null;
                }
            }
            catch (Exception Ex) {
                throw new Exception("getSolicitudInfobyID: " + Ex.Message);
            }
        }

        /// <summary>
        /// Verificar si el producto de AuditaNET esta Activado.
        /// </summary>
        /// <param name="projectID">Id del proyecto.</param>
        /// <returns>1 si esta desactivado</returns>
        public int verificarAuditaNet(int projectID) {
            // Queries ProductoSatelite through the corporate connection string from the global
            // configuration, not the instance's connection. It returns 1 when no row for the
            // project and the fixed NAME exists, and 0 when at least one does. projectID is
            // compared as a quoted literal.
            try {
                lock (LockObject) {
                    if (SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM ProductoSatelite where PROJECT_ID='{0}' AND NAME='AuditaNET'", projectID), LORVAVEX.EVRERA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, 999).Rows.Count == 0)
                        return 1;
                    else
                        return 0;

                }
            }
            catch (Exception Ex) {
                throw new Exception("verificarAuditaNet: " + Ex.Message);
            }
        }


        /// <summary>
        /// Builds a status timeline for one date window in another database. The window runs from
        /// fechainicio to the day after fechafin, both ends inclusive through BETWEEN, and each row
        /// gets an 'Error' or 'Procesando' label. Codes not listed in the CASE fall to
        /// 'Procesando'. The batch also adds placeholder rows for the window edges.
        /// </summary>
        public DataTable getEstatus(DateTime fechainicio, DateTime fechafin,string builderconnection) {

            try {
                lock (LockObject) {
                    
                    var strHeaderSolicitudUsuario = (new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = builderconnection }).GetHeaderTableName(BookName);
                    StringBuilder strQuery = new StringBuilder();
                    strQuery.AppendLine("Declare @fechainicio as datetime, @fechafin as datetime");
                    strQuery.AppendLine("set @fechainicio='" + fechainicio.ToString("yyyy/MM/dd")+"'");
                    // The upper bound is fechafin plus one day at midnight. For example, an end on
                    // day 10 allows rows up to 00:00 of day 11, including rows exactly at that
                    // instant.
                    strQuery.AppendLine("set @fechafin='" + fechafin.AddDays(1).ToString("yyyy/MM/dd") + "'");
                    // Status is copied into a varchar column of the temporary table, so callers
                    // read EstatusAuditanet back as text rather than as a number.
                    strQuery.AppendLine("create table #estatus(EstatusAuditanet varchar(50),idsolicitud varchar(50),FechaInicial datetime,actions varchar(50))");
                    strQuery.AppendLine("insert into #estatus (EstatusAuditanet,idsolicitud,FechaInicial,actions) select EstatusAuditaNET,IdSolicitud,FechaInicial, CASE");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=4 THEN 'Error'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=5 THEN 'Error'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=6 THEN 'Error'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=3 THEN 'Procesando'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=8 THEN 'Procesando'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=9 THEN 'Procesando'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=15 THEN 'Procesando'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=16 THEN 'Procesando'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=17 THEN 'Procesando'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=20 THEN 'Procesando'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=12 THEN 'Error'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=13THEN 'Error'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=14 THEN 'Error'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=18 THEN 'Error'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=21 THEN 'Error'");
                    strQuery.AppendLine("else 'Procesando'");
                    strQuery.AppendLine("END");
                    strQuery.AppendLine("from " + strHeaderSolicitudUsuario + " where FechaInicial between @fechainicio and @fechafin");
                    // If no row sits exactly at the start midnight, a 'solicitud inexistente' row
                    // with status 0 and id 0 is inserted at that instant. The second check does
                    // the same at the end bound, which is the day after fechafin. The result is
                    // ordered by FechaInicial.
                    strQuery.AppendLine("if (select COUNT(actions) from #estatus where FechaInicial=@fechainicio)=0");
                    strQuery.AppendLine("begin");
                    strQuery.AppendLine("insert into #estatus values(0,0,@fechainicio,'solicitud inexistente')");
                    strQuery.AppendLine("end");
                    strQuery.AppendLine("if (select COUNT(actions) from #estatus where FechaInicial=@fechafin)=0");
                    strQuery.AppendLine("begin");
                    strQuery.AppendLine("insert into #estatus values(0,0,@fechafin,'solicitud inexistente')");
                    strQuery.AppendLine("end");
                    strQuery.AppendLine(" SELECT * FROM #estatus order by FechaInicial asc");
                    // The temporary table is dropped within the same batch, so repeated calls on
                    // one connection do not collide on #estatus.
                    strQuery.AppendLine("drop table #estatus");
                    DataTable dt = SqlHelper.ExecuteDatatable(strQuery.ToString(), builderconnection, 999);
                    if (dt != null && dt.Rows.Count > 0)
                        return dt;

                    return null;
                }
            }
            catch (Exception Ex) {
                throw new Exception(string.Format("getEstatus: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Runs the same batch as getEstatus, with the same window, labels and placeholder rows.
        /// Only the prefix of its rethrown message differs.
        /// </summary>
        public DataTable getEstatusbyfechas(DateTime fechainicio, DateTime fechafin, string builderconnection)
        {

            try
            {
                lock (LockObject)
                {

                    var strHeaderSolicitudUsuario = (new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = builderconnection }).GetHeaderTableName(BookName);
                    StringBuilder strQuery = new StringBuilder();
                    strQuery.AppendLine("Declare @fechainicio as datetime, @fechafin as datetime");
                    strQuery.AppendLine("set @fechainicio='" + fechainicio.ToString("yyyy/MM/dd") + "'");
                    strQuery.AppendLine("set @fechafin='" + fechafin.AddDays(1).ToString("yyyy/MM/dd") + "'");
                    strQuery.AppendLine("create table #estatus(EstatusAuditanet varchar(50),idsolicitud varchar(50),FechaInicial datetime,actions varchar(50))");
                    strQuery.AppendLine("insert into #estatus (EstatusAuditanet,idsolicitud,FechaInicial,actions) select EstatusAuditaNET,IdSolicitud,FechaInicial, CASE");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=4 THEN 'Error'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=5 THEN 'Error'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=6 THEN 'Error'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=3 THEN 'Procesando'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=8 THEN 'Procesando'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=9 THEN 'Procesando'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=15 THEN 'Procesando'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=16 THEN 'Procesando'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=17 THEN 'Procesando'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=20 THEN 'Procesando'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=12 THEN 'Error'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=13THEN 'Error'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=14 THEN 'Error'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=18 THEN 'Error'");
                    strQuery.AppendLine("WHEN EstatusAuditaNET=21 THEN 'Error'");
                    strQuery.AppendLine("else 'Procesando'");
                    strQuery.AppendLine("END");
                    strQuery.AppendLine("from " + strHeaderSolicitudUsuario + " where FechaInicial between @fechainicio and @fechafin");
                    strQuery.AppendLine("if (select COUNT(actions) from #estatus where FechaInicial=@fechainicio)=0");
                    strQuery.AppendLine("begin");
                    strQuery.AppendLine("insert into #estatus values(0,0,@fechainicio,'solicitud inexistente')");
                    strQuery.AppendLine("end");
                    strQuery.AppendLine("if (select COUNT(actions) from #estatus where FechaInicial=@fechafin)=0");
                    strQuery.AppendLine("begin");
                    strQuery.AppendLine("insert into #estatus values(0,0,@fechafin,'solicitud inexistente')");
                    strQuery.AppendLine("end");
                    strQuery.AppendLine(" SELECT * FROM #estatus order by FechaInicial asc");
                    strQuery.AppendLine("drop table #estatus");
                    DataTable dt = SqlHelper.ExecuteDatatable(strQuery.ToString(), builderconnection, 999);
                    if (dt != null && dt.Rows.Count > 0)
                        return dt;

                    return null;
                }
            }
            catch (Exception Ex)
            {
                throw new Exception(string.Format("getEstatusbyfechas: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Recopilar Solicitudes.
        /// </summary>
        public List<CLS_SolicitudInfo> GetSolicitudInfo() {

            // Returns every live row of the instance's table, or null rather than an empty list
            // when there are none. HeaderTableName is not checked, so a missing table surfaces as
            // a query error.
            try {

                lock (LockObject) {

                    List<CLS_SolicitudInfo> Result = new List<CLS_SolicitudInfo>();
                    DataTable dt = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} where NUM_DOC>0", HeaderTableName), ConnectionString, 999);
                    if (dt.Rows.Count > 0) {
                        foreach (DataRow nRow in dt.Rows)
                            Result.Add(GetEntityObject(nRow));

                        return Result;
                    }
                    return null;
                }
            }
            catch (Exception Ex) {
                throw new Exception("GetSolicitudInfo: " + Ex.Message);
            }
        }

        /// <summary>
        /// Recopilar Solicitudes.
        /// </summary>
        public List<CLS_SolicitudInfo> GetSolicitudes() {

            // Lists CFDI requests that are tied to a SolicitudUsuario record and whose status is
            // not in the excluded set, highest su.Priority first. The second table is resolved
            // through MaestraDAL on the instance's connection.
            try {

                lock (LockObject) {

                    var SolicitudUsuario = MaestraDAL.GetHeaderTableName("SolicitudUsuario");

                    List<CLS_SolicitudInfo> Result = new List<CLS_SolicitudInfo>();
                    StringBuilder strQuery = new StringBuilder();

                    // Although the join is LEFT OUTER, the WHERE condition su.num_doc > 0 discards
                    // rows with no matching SolicitudUsuario. It therefore returns only the
                    // requests that have one.
                    strQuery.AppendLine("SELECT * FROM " + HeaderTableName + " swss LEFT OUTER JOIN " + SolicitudUsuario + " su ON swss.idsolicitudusuario = su.idinterno");
                    strQuery.AppendLine("WHERE swss.NUM_DOC > 0 AND su.num_doc > 0 AND swss.EstatusAuditaNET NOT IN (22, 29, 42, 43, 45)"); // NoEncontradas // Finalizado // Consultando // Consulta 1 // Consulta2
                    strQuery.AppendLine("AND swss.IdSolicitudUsuario IS NOT NULL AND swss.TipoSolicitud = 'CFDI'");
                    strQuery.AppendLine("ORDER BY su.Priority DESC");
                    foreach (DataRow nRow in SqlHelper.ExecuteDatatable(strQuery.ToString(), ConnectionString, 999).Rows) {
                        var solicitudInfo = GetEntityObject(nRow);
                        Result.Add(solicitudInfo);
                    }

                    return Result;
                }
            }
            catch (Exception Ex) {
                throw new Exception("GetSolicitudInfo: " + Ex.Message);
            }
        }

        /// <summary>
        /// Recopilar Solicitudes sin Id de la solicitud.
        /// </summary>
        public List<CLS_SolicitudInfo> GetSolicitudesSinIdSolicitud() {

            // Selects the requests that have neither an IdSolicitudUsuario nor a Padre, where null
            // and empty count alike, and whose status is in the list from
            // CLS_EstatusBAL.GetEstatus(). It returns null rather than an empty list when none
            // match.
            try {

                lock (LockObject) {

                    List<CLS_SolicitudInfo> Result = new List<CLS_SolicitudInfo>();
                    var estatus = CLS_EstatusBAL.GetEstatus();

                    if (string.IsNullOrEmpty(HeaderTableName))
                        throw new Exception("No se encontro el encabezado de la tabla");

                    string strFilterEstatus = string.Empty;
                    String str_query = "SELECT * FROM " + HeaderTableName + " WHERE NUM_DOC > 0 AND (IdSolicitudUsuario IS NULL OR IdSolicitudUsuario = '') AND (Padre IS NULL OR Padre = '')";
                    // The OR group is built the same way as in GetEntityObjectByEstatus. For
                    // example, a list of {1, 3} yields " EstatusAuditaNET = 1 OR EstatusAuditaNET
                    // = 3" inside AND ( ).
                    foreach (int EstatusItem in estatus)
                        strFilterEstatus += string.Format(" {2} {0} = {1}", "EstatusAuditaNET", EstatusItem, string.IsNullOrWhiteSpace(strFilterEstatus) ? string.Empty : "OR");
                    str_query += "AND (" + strFilterEstatus + ")";
                    var dtData = SqlHelper.ExecuteDatatable(str_query, ConnectionString, 999);
                    if (dtData != null && dtData.Rows.Count > 0) {
                        foreach (DataRow nRow in dtData.Rows)
                            Result.Add(GetEntityObject(nRow));

                        return Result;
                    }
                    return null;
                }
            }
            catch (Exception Ex) {
                throw new Exception("GetSolicitudesSinIdSolicitud: " + Ex.Message);
            }
        }

        /// <summary>
        /// Actualizar todas las solicitudes al estatus 29.
        /// </summary>
        public void UpdateStatusToFinished() {

            // Sets status code 29 on every row whose code differs, with no NUM_DOC filter. This
            // includes rows that Delete has negated. Afterwards GetSolicitudesNoFinalizadas and
            // the other filters that exclude 29 see no rows.
            try {

                lock (LockObject) {

                    string str_query = string.Empty;

                    if (string.IsNullOrEmpty(HeaderTableName))
                        throw new Exception("No se encontro el encabezado de la tabla");

                    str_query = "UPDATE " + HeaderTableName + " SET ESTATUSAUDITANET=29 WHERE ESTATUSAUDITANET<>29";

                    SqlHelper.ExecuteNonQuery(str_query, ConnectionString, 999);

                }
            }
            catch (Exception Ex) {
                throw new Exception("GetSolicitudesSinIdSolicitud: " + Ex.Message);
            }
        }

        /// <summary>
        /// Same status filter as GetSolicitudesSinIdSolicitud, but restricted to one
        /// IdSolicitudUsuario. It returns null when nothing matches and throws when the header
        /// table is missing.
        /// </summary>
        public List<CLS_SolicitudInfo> GetSolicitudesByEstatusProcesando(string IdInterno) {

            try {

                lock (LockObject) {

                    List<CLS_SolicitudInfo> result = new List<CLS_SolicitudInfo>();
                    var estatus = CLS_EstatusBAL.GetEstatus();

                    if (string.IsNullOrEmpty(HeaderTableName))
                        throw new Exception("No se encontro el encabezado de la tabla");

                    string strFilterEstatus = string.Empty;
                    String str_query = "SELECT * FROM " + HeaderTableName + " WHERE NUM_DOC > 0 AND IdSolicitudUsuario = '" + EscapeSql(IdInterno) + "'";
                    foreach (int EstatusItem in estatus)
                        strFilterEstatus += string.Format(" {2} {0} = {1}", "EstatusAuditaNET", EstatusItem, string.IsNullOrWhiteSpace(strFilterEstatus) ? string.Empty : "OR");
                    str_query += "AND (" + strFilterEstatus + ")";
                    var dtData = SqlHelper.ExecuteDatatable(str_query, ConnectionString, 999);
                    if (dtData != null && dtData.Rows.Count > 0) {
                        foreach (DataRow nRow in dtData.Rows)
                            result.Add(GetEntityObject(nRow));

                        return result;
                    }
                    return null;
                }
            }
            catch (Exception Ex) {
                throw new Exception("GetSolicitudesSinIdSolicitud: " + Ex.Message);
            }
        }

        /// <summary>
        /// Recopilar solicitudes por proyecto.
        /// </summary>
        /// <param name="ProjectId">Id del proyecto.</param>
        /// <param name="ConnectionString">Connection string del proyecto.</param>
        public List<CLS_SolicitudInfo> GetSolicitudesByProject(int ProjectId, string ConnectionString) {

            // Lists the CFDI requests of one project's database that are linked to
            // SolicitudUsuario and whose status is not 29. The ConnectionString parameter shadows
            // the property, so both lookups and the query use the project's database. It returns
            // null rather than an empty list when there are none.
            try {

                lock (LockObject) {


                    LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDAL = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                    // This local HeaderTableName holds the table from the project's database and
                    // shadows the field, so the instance's HeaderTableName is left as it was.
                    var HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                    var SolicitudUsuario = MaestraDAL.GetHeaderTableName("SolicitudUsuario");
                    List<CLS_SolicitudInfo> Result = new List<CLS_SolicitudInfo>();
                    StringBuilder strQuery = new StringBuilder();
                    // As in GetSolicitudes, the WHERE condition on su.num_doc turns the outer join
                    // into matched rows only.
                    strQuery.AppendFormat("SELECT * FROM {0} swss left outer join {1} su on swss.idsolicitudusuario = su.idinterno where swss.NUM_DOC > 0 and su.num_doc > 0 AND swss.EstatusAuditaNET != 29 AND swss.IdSolicitudUsuario IS NOT NULL AND swss.TipoSolicitud = 'CFDI'", HeaderTableName, SolicitudUsuario);
                    DataTable dt = SqlHelper.ExecuteDatatable(strQuery.ToString(), ConnectionString, 999);
                    if (dt.Rows.Count > 0) {
                        foreach (DataRow nRow in dt.Rows) {

                            CLS_SolicitudInfo dato = GetEntityObject(nRow);
                            // ProjectId is not a column. It is stamped from the argument so that
                            // callers merging several projects can tell the rows apart.
                            dato.ProjectId = ProjectId;
                            Result.Add(dato);
                        }
                        return Result;
                    }
                    return null;
                }
            }
            catch (Exception Ex) {
                throw new Exception("GetSolicitudInfo: " + Ex.Message);
            }
        }

        /// <summary>
        /// Recopilar Solicitudes SAT por su Id Interno de proceso.
        /// </summary>
        /// <param name="IdSolicitudUsuario">Id Interno de la solicitud.</param>
        public List<CLS_SolicitudInfo> GetSolicitudesSATByIdInterno(string IdSolicitudUsuario) {

            // Returns every live row for one internal id, of any type and status. It gives an
            // empty list when none match and throws with a prefix on any failure.
            try {

                lock (LockObject) {

                    List<CLS_SolicitudInfo> Result = new List<CLS_SolicitudInfo>();
                    DataTable dt = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE {1} > 0 AND {2} = '{3}'", HeaderTableName, "NUM_DOC", "IdSolicitudUsuario", EscapeSql(IdSolicitudUsuario)), ConnectionString, 999);
                    foreach (DataRow nRow in dt.Rows)
                        Result.Add(GetEntityObject(nRow));

                    return Result;
                }
            }
            catch (Exception Ex) {

                throw new Exception("GetSolicitudesSATByIdInterno: " + Ex.Message);
            }
        }

        /// <summary>
        /// Returns every live row for one internal id. Any exception, including a missing header
        /// table or a query error, turns into null, so callers cannot tell failure from a missing
        /// table. A query with no matches returns an empty list.
        /// </summary>
        public List<CLS_SolicitudInfo> GetCantidadIntentos(string idSolicitudUsuario) {

            try {

                lock (LockObject) {

                    List<CLS_SolicitudInfo> Return = new List<CLS_SolicitudInfo>();
                    if (string.IsNullOrEmpty(HeaderTableName))
                        throw new Exception("No se obtuvo el Encabezado");

                    DataTable dt = SqlHelper.ExecuteDatatable("SELECT * FROM " + HeaderTableName + " WHERE IdSolicitudUsuario = '" + EscapeSql(idSolicitudUsuario) + "' and NUM_DOC > 0 ", ConnectionString, 999);
                    if (dt == null && dt.Rows.Count <= 0)
                        throw new Exception();

                    foreach (DataRow nRow in dt.Rows)
                        Return.Add(GetEntityObject(nRow));

                    return Return;
                }
            }
            catch (Exception) {

                return null;
            }
        }

        /// <summary>
        /// Devuelve la cantidad de solicitudes no terminadas que tiene un Idsolicitudusuario
        /// </summary>
        /// <param name="idSolicitudUsuario">Id interno de la solicitud.</param>
        public int GetSolicitudesNoFinalizadas(string idSolicitudUsuario) {

            // Counts the live CFDI rows for the internal id whose status is not 29. It fetches the
            // rows and counts them rather than using COUNT. 0 means none remain, and a missing
            // header table throws.
            try {

                lock (LockObject) {

                    if (string.IsNullOrEmpty(HeaderTableName))
                        throw new Exception("No se obtuvo el Encabezado");

                    DataTable dt = SqlHelper.ExecuteDatatable("SELECT * FROM " + HeaderTableName + " WHERE IdSolicitudUsuario = '" + EscapeSql(idSolicitudUsuario) + "'" +
                    "AND TipoSolicitud = 'CFDI' AND EstatusAuditaNET !=29 AND NUM_DOC > 0", ConnectionString, 999);
                    if (dt != null && dt.Rows.Count > 0)
                        return dt.Rows.Count;

                    return 0;
                }
            }
            catch (Exception Ex) {

                throw new Exception("GetSolicitudesNoFinalizadas: " + Ex.Message);
            }
        }

        /// <summary>
        /// Recopilar Solicitudes SAT de un usuario por Project Id.
        /// </summary>
        /// <param name="IdProject">Identificador de proyecto.</param>
        /// <param name="ConnectionString">Cadena de Conexion.</param>
        public List<CLS_SolicitudInfo> GetSolicitudSATByIdUsuario(int IdProject, string ConnectionString) {

            // In another database, takes the IdInterno of every 'Metadatos' SolicitudUsuario
            // record into a temporary table and returns the SAT rows linked to them. IdProject is
            // not used in the query. It is stamped on each result together with Procesando = true.
            // No rows, a missing table or any error all return null.
            try {

                lock (LockObject) {
                    

                    List<CLS_SolicitudInfo> Return = new List<CLS_SolicitudInfo>();
                    var strHeaderSolicitudSAT = (new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString }).GetHeaderTableName(BookName);
                    var strHeaderSolicitudUsuario = (new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString }).GetHeaderTableName("SolicitudUsuario");

                    if (string.IsNullOrWhiteSpace(strHeaderSolicitudSAT) || string.IsNullOrWhiteSpace(strHeaderSolicitudUsuario))
                        throw new Exception("No se encontro encabezado");

                    StringBuilder StrSp = new StringBuilder();
                    StrSp.AppendLine("SELECT IdInterno INTO #SolicitudU FROM " + strHeaderSolicitudUsuario + " WHERE NUM_DOC > 0 AND TipoSolicitud = 'Metadatos'");
                    // The INNER JOIN keeps only SAT rows whose IdSolicitudUsuario matches a
                    // collected IdInterno. Both tables' columns are returned, and GetEntityObject
                    // reads only the names it knows.
                    StrSp.AppendLine("SELECT * FROM " + strHeaderSolicitudSAT + " as SAT INNER JOIN #SolicitudU as Usuario on SAT.IdSolicitudUsuario = Usuario.IdInterno");
                    StrSp.AppendLine("drop table #SolicitudU");

                    DataTable dtResult = SqlHelper.ExecuteDatatable(StrSp.ToString(), ConnectionString, 999);
                    if (dtResult == null || dtResult.Rows.Count < 1)
                        throw new Exception("Sin registros");
                    foreach (DataRow dtRow in dtResult.Rows) {
                        var dato = GetEntityObject(dtRow);
                        dato.ProjectId = IdProject;
                        dato.Procesando = true;
                        Return.Add(dato);
                    }
                    return Return;
                }
            }
            catch (Exception) {

                return null;
            }
        }

        /// <summary>
        /// Returns the live 'Metadatos' requests for one internal id from another database. It
        /// returns null when the table is missing, when no row matches, or on any error. Callers
        /// must handle null rather than expect an empty list.
        /// </summary>
        public List<CLS_SolicitudInfo> GetSolicitudesSATByIdUsuario(string IdSolicitudUsuario, string StringConnection) {

            try {

                lock (LockObject) {
                    List<CLS_SolicitudInfo> Result = new List<CLS_SolicitudInfo>();
                    var strHeaderSolicitudSAT = (new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = StringConnection }).GetHeaderTableName(BookName);
                    if (string.IsNullOrWhiteSpace(strHeaderSolicitudSAT))
                        throw new Exception("No se encontro el encabezado");

                    StringBuilder strQuery = new StringBuilder();
                    strQuery.AppendLine("SELECT * FROM " + strHeaderSolicitudSAT);
                    strQuery.AppendLine("WHERE NUM_DOC > 0");
                    strQuery.AppendLine("AND IdSolicitudUsuario = '" + EscapeSql(IdSolicitudUsuario) + "'");
                    strQuery.AppendLine("AND TipoSolicitud = 'Metadatos'");
                    DataTable dt = SqlHelper.ExecuteDatatable(strQuery.ToString(), StringConnection, 999);
                    if (dt == null || dt.Rows.Count < 1)
                        throw new Exception();
                    foreach (DataRow dtRow in dt.Rows)
                        Result.Add(GetEntityObject(dtRow));

                    return Result;
                }
            }
            catch (Exception) {

                return null;
            }
        }

        /// <summary>
        /// Recopilar Solicitudes SAT de metadatos por su Id interno.
        /// </summary>
        /// <param name="IdSolicitudUsuario">Id interno de la solicitud.</param>
        public List<CLS_SolicitudInfo> GetSolicitudesSATByIdUsuario(string IdSolicitudUsuario) {

            // Same query as the overload with a connection string, but against the instance's
            // table and connection, with the same null-on-empty and null-on-error results.
            try {

                lock (LockObject) {

                    List<CLS_SolicitudInfo> Result = new List<CLS_SolicitudInfo>();
                    if (string.IsNullOrWhiteSpace(HeaderTableName))
                        throw new Exception("No se encontro el encabezado");

                    StringBuilder strQuery = new StringBuilder();
                    strQuery.AppendLine("SELECT * FROM " + HeaderTableName);
                    strQuery.AppendLine("WHERE NUM_DOC > 0");
                    strQuery.AppendLine("AND IdSolicitudUsuario = '" + EscapeSql(IdSolicitudUsuario) + "'");
                    strQuery.AppendLine("AND TipoSolicitud = 'Metadatos'");
                    DataTable dt = SqlHelper.ExecuteDatatable(strQuery.ToString(), ConnectionString, 999);
                    if (dt == null || dt.Rows.Count < 1)
                        throw new Exception();
                    foreach (DataRow dtRow in dt.Rows)
                        Result.Add(GetEntityObject(dtRow));

                    return Result;
                }
            }
            catch (Exception) {

                return null;
            }
        }

        /// <summary>
        /// Devuelve la cantidad de solicitudes divididas que tiene un Idsolicitudusuario
        /// </summary>
        /// <param name="SolicitudInfoSAT">Solicitud de la que se toma el Id interno.</param>
        public int GetCantidadSolicitudesDivididasBySolicitud(CLS_SolicitudInfo SolicitudInfoSAT) {

            // Counts the live rows for the request's IdSolicitudUsuario that have a non-empty
            // Padre, meaning rows produced by splitting. For example, a request with no Padre that
            // is split into two halves gives 2. If each half splits again into two, every row with
            // Padre set is counted and the result is 6. The top request itself is never counted.
            try {

                lock (LockObject) {

                    if (string.IsNullOrWhiteSpace(HeaderTableName))
                        throw new Exception("No se encontro el encabezado del Book");

                    DataTable dt = SqlHelper.ExecuteDatatable("SELECT * FROM " + HeaderTableName + " WHERE NUM_DOC > 0 AND (Padre IS NOT NULL AND Padre <> '') AND IdSolicitudUsuario = '" + EscapeSql(SolicitudInfoSAT.IdSolicitudUsuario) + "'", ConnectionString, 999);
                    if (dt == null || dt.Rows.Count <= 0)
                        return 0;

                    return dt.Rows.Count;
                }
            }
            catch (Exception Ex) {
                throw new Exception("GetCantidadSolicitudesDivididasBySolicitud: " + Ex.Message);
            }
        }

        /// <summary>
        /// Recopilar Zips de las solicitudes dadas de alta en un rango de fechas.
        /// </summary>
        /// <param name="FechaInicial">Fecha inicial.</param>
        /// <param name="FechaFinal">Fecha final.</param>
        /// <param name="TipoSolicitud">Tipo de solicitud.</param>
        public DataTable GetDescargasBySolicitudSAT(DateTime FechaInicial, DateTime FechaFinal, string TipoSolicitud) {

            // Joins this instance's request table to the header table of the "SATProcessDownload"
            // book in the same database on IdSolicitud. It returns IdSolicitud, NombreZip and
            // RutaZip for requests of the given type created between the two dates. No rows, a
            // missing table or any error return null.
            try {

                lock (LockObject) {

                    var strHeaderBookDescarga = "SATProcessDownload";
                    string strHeaderSolicitudSAT = string.Empty, strHeaderDescarga = string.Empty;
                    strHeaderSolicitudSAT = HeaderTableName;
                    strHeaderDescarga = (new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString }).GetHeaderTableName(strHeaderBookDescarga);

                    if (string.IsNullOrWhiteSpace(strHeaderSolicitudSAT) || string.IsNullOrWhiteSpace(strHeaderDescarga))
                        throw new Exception("No se encontro Book encabezado");
                    StringBuilder strQuery = new StringBuilder();
                    strQuery.AppendLine("SELECT SolicitudSAT.IdSolicitud, DescargasSAT.NombreZip, DescargasSAT.RutaZip FROM "
                        + strHeaderSolicitudSAT + " as SolicitudSAT INNER JOIN " + strHeaderDescarga + " AS DescargasSAT ");
                    strQuery.AppendLine("ON SolicitudSAT.IdSolicitud = DescargasSAT.IdSolicitud ");
                    strQuery.AppendLine("WHERE SolicitudSAT.NUM_DOC > 0 AND ");
                    strQuery.AppendLine("TipoSolicitud = '" + EscapeSql(TipoSolicitud) + "' AND ");
                    // FHA_ALTA is compared against a half-open range, the start day's midnight up
                    // to the midnight after FechaFinal. Every time on the final day is therefore
                    // included.
                    strQuery.AppendLine("SolicitudSAT.FHA_ALTA >= '" + FechaInicial.ToString("yyyy/MM/dd") + "' AND SolicitudSAT.FHA_ALTA < '" + FechaFinal.AddDays(1).ToString("yyyy/MM/dd") + "'");
                    DataTable dtZips = SqlHelper.ExecuteDatatable(strQuery.ToString(), ConnectionString, 999);
                    if (dtZips == null || dtZips.Rows.Count <= 0)
                        throw new Exception("No se encontraron registros");

                    return dtZips;
                }

            }
            catch (Exception) {

                return null;
            }
        }

        /// <summary>
        /// Recopilar Solicitudes de Corporativo.
        /// </summary>
        public DataTable GetSolicitudesSATCorp(Project ProjectInfo, string ConnectionString) {
            // Returns all live request rows from another database. Two constant columns, Compania
            // and IdProyecto, are added so that rows from several companies can be merged into one
            // table.
            try {
                lock (LockObject) {
                    string strHeader = (new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString }).GetHeaderTableName(BookName);
                    string strCompaniaRS = string.Empty;

                    // The company name uses RazonSocial when it is not blank and NombreComercial
                    // otherwise. For example, an empty RazonSocial with NombreComercial "ABC"
                    // labels every row "ABC".
                    var CompaniaInfo = (new CLS_CompaniaBAL { ConnectionString = ConnectionString }).GetCompaniaInfo();
                    if (!string.IsNullOrWhiteSpace(CompaniaInfo.RazonSocial))
                        strCompaniaRS = CompaniaInfo.RazonSocial;
                    else
                        strCompaniaRS = CompaniaInfo.NombreComercial;

                    StringBuilder strQuery = new StringBuilder();
                    strQuery.AppendLine(string.Format("select *,'{0}'as Compania,'{1}'as IdProyecto FROM {2} where num_doc>0 ", EscapeSql(strCompaniaRS), ProjectInfo.Id, strHeader));

                    return SqlHelper.ExecuteDatatable(strQuery.ToString(), ConnectionString, 999);
                }
            }
            catch (Exception Ex) {
                throw new Exception("GetSolicitudesCorp: " + Ex.Message);
            }
        }

        /// <summary>
        /// Obtener Solicitudes SAT por su IdSolicitudUsuario
        /// </summary>
        /// <param name="IdSolicitudUsuario">Identificador interno de la solicitud.</param>
        public List<CLS_SolicitudInfo> GetRequestsInfoByIDRequest(string IdSolicitudUsuario) {

            // Returns the live rows for the internal id whose status is not 29. Result lives
            // outside the try and the catch returns it. No match or any error gives an empty list,
            // and a mapping failure part way through returns only the rows added before it.
            List<CLS_SolicitudInfo> Result = new List<CLS_SolicitudInfo>();
            
            try {

                lock (LockObject) {

                    if (string.IsNullOrEmpty(HeaderTableName))
                        throw new Exception("No se encontro encabezado de la tabla");

                    StringBuilder strQuery = new StringBuilder();
                    strQuery.AppendLine("SELECT * FROM " + HeaderTableName + " WHERE NUM_DOC > 0 AND IdSolicitudUsuario = '" + EscapeSql(IdSolicitudUsuario) + "' AND EstatusAuditaNET != 29");
                    var dtData = SqlHelper.ExecuteDatatable(strQuery.ToString(), ConnectionString, 999);
                    if (dtData == null || dtData.Rows.Count <= 0)
                        throw new Exception("No se encontraron registros");

                    foreach (DataRow nRow in dtData.Rows)
                        Result.Add(GetEntityObject(nRow));

                    return Result;
                }
            }
            catch {

                return Result;
            }
        }

        /// <summary>
        /// Obtener las solicitudes Metadato
        /// </summary>
        /// <param name="idSolicitusUsuario">Identificador interno de la solicitud.</param>
        public List<CLS_SolicitudInfo> GetSolicitudesMetadataByIdInterno(string idSolicitusUsuario) {

            // Runs without taking LockObject and without checking HeaderTableName. No match
            // returns an empty list, while any failure rethrows with the original exception kept
            // as InnerException.
            List<CLS_SolicitudInfo> Solicitudes = new List<CLS_SolicitudInfo>();
            
            try {

                StringBuilder sbQuery = new StringBuilder();
                sbQuery.AppendLine("SELECT");
                sbQuery.AppendLine("*");
                sbQuery.AppendLine("FROM " + HeaderTableName);
                sbQuery.AppendLine("WHERE NUM_DOC > 0");
                sbQuery.AppendLine("AND TipoSolicitud = 'Metadatos'");
                sbQuery.AppendLine("AND IdSolicitudUsuario = '" + EscapeSql(idSolicitusUsuario) + "'");

                DataTable dtData = SqlHelper.ExecuteDatatable(sbQuery.ToString(), ConnectionString, 999);

                foreach (DataRow Row in dtData.Rows) {

                    Solicitudes.Add(GetEntityObject(Row));
                }

                return Solicitudes;
            }
            catch (Exception Ex) {

                throw new Exception("GetSolicitudesMetadataByIdInterno: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Obtener Solicitudes con el mismo Padre.
        /// </summary>
        /// <param name="SATRequest">Solicitud de referencia.</param>
        public List<CLS_SolicitudInfo> GetSATRequestsByParentID(CLS_SolicitudInfo SATRequest) {

            // Returns the siblings of a request: rows with the same Padre, excluding the request
            // itself by IdSolicitud. A null Padre escapes to null and concatenates as an empty
            // literal, so it matches rows whose Padre is ''. The method takes no lock.
            List<CLS_SolicitudInfo> Return = new List<CLS_SolicitudInfo>();

            try {

                DataTable dt = SqlHelper.ExecuteDatatable("SELECT * FROM " + HeaderTableName + " WHERE NUM_DOC > 0 AND Padre = '" + EscapeSql(SATRequest.Padre) + "' AND IdSolicitud <> '" + EscapeSql(SATRequest.IdSolicitud) + "'", ConnectionString, 999);

                foreach (DataRow Row in dt.Rows) {

                    Return.Add(GetEntityObject(Row));
                }

                return Return;
            }
            catch (Exception Ex) {

                throw new Exception("GetSATRequestsByParentID: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Obtener Solicitudes por IdInterno generico.
        /// </summary>
        /// <param name="internalID">Identificador interno de la solicitud.</param>
        public List<CLS_SolicitudInfo> GetAllSATRequestsByIDRequest(string internalID) {

            // Returns every live row for the internal id, of any type and status. As in
            // GetRequestsInfoByIDRequest, no match or any error yields the list built so far,
            // which may be empty.
            List<CLS_SolicitudInfo> Return = new List<CLS_SolicitudInfo>();

            try {

                lock (LockObject) {

                    if (string.IsNullOrEmpty(HeaderTableName))
                        throw new Exception("No se encontro encabezado de la tabla");

                    StringBuilder strQuery = new StringBuilder();
                    strQuery.AppendLine("SELECT * FROM " + HeaderTableName + " WHERE NUM_DOC > 0 AND IdSolicitudUsuario = '" + EscapeSql(internalID) + "'");
                    var dtData = SqlHelper.ExecuteDatatable(strQuery.ToString(), ConnectionString, 999);
                    if (dtData == null || dtData.Rows.Count <= 0)
                        throw new Exception("No se encontraron registros");
                    foreach (DataRow nRow in dtData.Rows)
                        Return.Add(GetEntityObject(nRow));

                    return Return;
                }
            }
            catch {

                return Return;
            }
        }

        /// <summary>
        /// Obtener Solicitudes hijas de una solicitud.
        /// </summary>
        /// <param name="SATRequest">Solicitud padre.</param>
        public List<CLS_SolicitudInfo> GetChildSATRequests(CLS_SolicitudInfo SATRequest) {

            // Returns the direct children only: rows whose Padre equals this request's
            // IdSolicitud. Grandchildren carry their own parent's IdSolicitud in Padre, so they
            // are not included. The method takes no lock.
            List<CLS_SolicitudInfo> Return = new List<CLS_SolicitudInfo>();

            try {

                DataTable dt = SqlHelper.ExecuteDatatable("SELECT * FROM " + HeaderTableName + " WHERE NUM_DOC > 0 AND Padre = '" + EscapeSql(SATRequest.IdSolicitud) + "' AND IdSolicitud <> '" + EscapeSql(SATRequest.IdSolicitud) + "'", ConnectionString, 999);

                foreach (DataRow Row in dt.Rows) {

                    Return.Add(GetEntityObject(Row));
                }

                return Return;
            }
            catch (Exception Ex) {

                throw new Exception("GetSATRequestsByParentID: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Recopilar el nivel de division maximo de las solicitudes.
        /// </summary>
        /// <param name="satRequest">Solicitud de la que se toma el Id interno.</param>
        public int GetMaxLevelOfDivision(CLS_SolicitudInfo satRequest) {

            // The batch returns MAX(NivelDivision) over the split rows for the request's
            // IdSolicitudUsuario. For example, children at levels 1, 2 and 2 give 2. With no split
            // rows, MAX is NULL and arrives as DBNull, which becomes 0. Errors are rethrown
            // unchanged.
            try {

                lock (LockObject) {

                    if (string.IsNullOrWhiteSpace(HeaderTableName))
                        throw new Exception("No se encontro el encabezado del Book");
                    StringBuilder strQuery = new StringBuilder();
                    strQuery.AppendLine("DECLARE @SPLIT AS INTEGER");
                    strQuery.AppendLine("");
                    strQuery.AppendLine("SELECT @SPLIT = MAX(NivelDivision) FROM " + HeaderTableName);
                    strQuery.AppendLine("WHERE NUM_DOC > 0 AND (Padre IS NOT NULL AND Padre <> '') AND IdSolicitudUsuario = '" + EscapeSql(satRequest.IdSolicitudUsuario) + "'");
                    strQuery.AppendLine("");
                    strQuery.AppendLine("SELECT @SPLIT");
                    object objResult = SqlHelper.ExecuteScalar(strQuery.ToString(), ConnectionString, 999);

                    return objResult != DBNull.Value ? Convert.ToInt32(objResult) : 0;
                }

            }
            catch (Exception) {

                throw;
            }
        }

        /// <summary>
        /// Eliminar una solicitud SAT.
        /// </summary>
        /// <param name="satRequest">Solicitud a eliminar.</param>
        public int Delete(CLS_SolicitudInfo satRequest) {

            // Soft-deletes by negating NUM_DOC, so that every NUM_DOC > 0 filter in this class
            // skips the row. For example, 15 becomes -15. Both Id and IdSolicitud must match. A
            // second call changes nothing because the row no longer has NUM_DOC > 0.
            // GetEntityObject(long) with -15 can still read it.
            try {

                lock (LockObject) {

                    if (string.IsNullOrWhiteSpace(HeaderTableName))
                        throw new Exception("No se encontro el encabezado del Book");

                    StringBuilder strQuery = new StringBuilder();
                    strQuery.AppendLine("UPDATE " + HeaderTableName);
                    strQuery.AppendLine("SET NUM_DOC = NUM_DOC * (-1)");
                    strQuery.AppendLine(string.Format("WHERE NUM_DOC > 0 AND NUM_DOC = {0} AND {1} = '{2}'", satRequest.Id, "IdSolicitud", EscapeSql(satRequest.IdSolicitud)));
                    strQuery.AppendLine("SELECT @@ROWCOUNT");

                    // ExecuteNonQuery is used even though the batch ends with SELECT @@ROWCOUNT.
                    // The returned int is whatever SqlHelper reports for the batch.
                    return SqlHelper.ExecuteNonQuery(strQuery.ToString(), ConnectionString, 999);
                }
            }
            catch {

                throw;
            }
        }

        #endregion
    }
}
