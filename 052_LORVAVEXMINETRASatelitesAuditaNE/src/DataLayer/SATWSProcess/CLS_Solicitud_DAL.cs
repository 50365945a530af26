/*
 * Data access for request records kept in the SATWSSolicitud e-book. The constructor resolves the
 * connection string and the header table. Insert and Update send the entity's fields as typed
 * field values through the e-book functions, and the GetEntityObject family reads header rows back
 * with plain SQL and maps each DataRow into CLS_SolicitudInfo or CLS_SolicitudInfo02. SetPriority
 * and RemovePriority maintain the PrioridadEnCola queue column inside T-SQL transactions, while
 * SolicitudExist and GetResultBySolicitud look for duplicates and per-request results. The static
 * helpers load the corporate config into PROCNASA.GLOBAL.CONFIG_CORP and read DBPROJECTS to build
 * per-project connection strings and the list of projects the current user can open. The lookup
 * methods refresh the shared HeaderTableName field, but the queue, duplicate and result queries
 * read it as it stands, so they rely on the constructor having set it.
 */
using LORVAVEX.MINETRA.CoreFoundation;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.BPM_BusinessFlow;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    /// <summary>
    /// Instance methods need the constructor to have found a system connection string. Otherwise
    /// ConnectionString, MaestraDAL and HeaderTableName stay unset, and any method that touches
    /// MaestraDAL ends in a wrapped exception.
    /// </summary>
    internal class CLS_Solicitud_DAL
    {
        #region Properties and Variables
        /// <summary>
        /// Book name passed to the e-book layer for inserts, updates and header-table lookups.
        /// </summary>
        public const string BookName = "SATWSSolicitud";
        public string ConnectionString { get; set; }
        /// <summary>
        /// Resolves book names to physical header table names. It is created only in the
        /// constructor, and only when a system connection string exists.
        /// </summary>
        public CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDAL;
        /// <summary>
        /// Cached header table of the book. The read methods reload it before they query, while
        /// SetPriority, RemovePriority, GetResultBySolicitud and SolicitudExist use whatever value
        /// it already holds.
        /// </summary>
        string HeaderTableName;
        #endregion

        #region Constructors
        public CLS_Solicitud_DAL()
        {
            // With no system connection string configured, the object is built with no connection,
            // no MaestraDAL and no table name.
            if (!string.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
            {
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
                MaestraDAL = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
            }
        }
        #endregion

        /// <summary>
        /// Writes a new header record and returns whatever InsertinBook gives back. Only the listed
        /// fields are sent, so Id, PrioridadEnCola and DescEstatusAuditaNET are not written, and a
        /// new row's queue position is set only when SetPriority runs on it.
        /// </summary>
        public int Insert(CLS_SolicitudInfo SolicitudInfo)
        {
            int num_doc_solicitud = 0;
            try
            {
                if (SolicitudInfo != null)
                {
                    List<CoreFoundation.Common.DataLayer.CLS_FieldValues> HeaderData = new List<CoreFoundation.Common.DataLayer.CLS_FieldValues>();
                    // Dates go out through DateTime.ToString() under the current culture and are
                    // tagged OnlyDate. The e-book layer therefore receives culture-formatted text
                    // plus the field type, and the reading side parses it back with DateTime.Parse
                    // under the same culture.
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaSolicitud", SolicitudInfo.FechaSolicitud.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.OnlyDate));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaInicial", SolicitudInfo.FechaInicial.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.OnlyDate));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaFinal", SolicitudInfo.FechaFinal.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.OnlyDate));

                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("RFCSolicitante", SolicitudInfo.RFCSolicitante, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("RFCEmisor", SolicitudInfo.RFCEmisor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("RFCReceptor", SolicitudInfo.RFCReceptor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));

                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoSolicitud", SolicitudInfo.TipoSolicitud, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("IdSolicitud", SolicitudInfo.IdSolicitud, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("CodEstatus", SolicitudInfo.CodEstatus, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("Mensaje", SolicitudInfo.Mensaje, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));

                    // Numeric fields are sent as text. The status enum is cast to its int value,
                    // so the column holds the number, which the mappers later turn back into the
                    // enum with Enum.Parse.
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("NumVerificaciones", SolicitudInfo.NumVerificaciones.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusAuditaNET", ((int)SolicitudInfo.EstatusAuditaNET).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    // Each bool becomes "1" or "0" as an Integer field. On read, Convert.ToBoolean
                    // maps any nonzero number back to true.
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportClients", (SolicitudInfo.ImportClients ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportEmployes", (SolicitudInfo.ImportEmployes ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportProducts", (SolicitudInfo.ImportProducts ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportSuppliers", (SolicitudInfo.ImportSuppliers ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportEmployesProduct", (SolicitudInfo.ImportEmployesProduct ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportSuplierProduct", (SolicitudInfo.ImportSuplierProduct ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("Overwrite", (SolicitudInfo.Overwrite ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("KeepFiles", (SolicitudInfo.KeepFiles ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroCFDIs", SolicitudInfo.NumeroCFDIs.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("VerReporte", (SolicitudInfo.VerReporte ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));

                    // The third argument is null, so only header data is sent. The value
                    // InsertinBook returns becomes the method's result unchanged.
                    num_doc_solicitud = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, HeaderData, null, ConnectionString);
                }
                else
                    throw new Exception("No se recibio parametro para agregar.");
            }
            catch (Exception ex)
            {
                // Every failure, including the null-argument check above, is rethrown as a new
                // Exception carrying only the prefixed message, so the inner exception and its
                // stack trace are dropped.
                throw new Exception(string.Format("Insert: {0}", ex.Message));
            }
            return num_doc_solicitud;
        }
        /// <summary>
        /// Sends the same field list as Insert, and UpdateinBook rewrites the row whose NUM_DOC is
        /// SolicitudInfo.Id. Keep the two lists in step: a column added to only one of them is
        /// written on create but not on edit, or the other way round. PrioridadEnCola is absent
        /// here too, so an update leaves the queue position alone.
        /// </summary>
        public int Update(CLS_SolicitudInfo SolicitudInfo)
        {
            int num_doc_solicitud = 0;
            try
            {
                if (SolicitudInfo != null)
                {
                    List<CoreFoundation.Common.DataLayer.CLS_FieldValues> HeaderData = new List<CoreFoundation.Common.DataLayer.CLS_FieldValues>();
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaSolicitud", SolicitudInfo.FechaSolicitud.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.OnlyDate));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaInicial", SolicitudInfo.FechaInicial.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.OnlyDate));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaFinal", SolicitudInfo.FechaFinal.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.OnlyDate));

                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("RFCSolicitante", SolicitudInfo.RFCSolicitante, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("RFCEmisor", SolicitudInfo.RFCEmisor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("RFCReceptor", SolicitudInfo.RFCReceptor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));

                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoSolicitud", SolicitudInfo.TipoSolicitud, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("IdSolicitud", SolicitudInfo.IdSolicitud, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("CodEstatus", SolicitudInfo.CodEstatus, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("Mensaje", SolicitudInfo.Mensaje, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));

                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("NumVerificaciones", SolicitudInfo.NumVerificaciones.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusAuditaNET", ((int)SolicitudInfo.EstatusAuditaNET).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportClients", (SolicitudInfo.ImportClients ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportEmployes", (SolicitudInfo.ImportEmployes ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportProducts", (SolicitudInfo.ImportProducts ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportSuppliers", (SolicitudInfo.ImportSuppliers ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportEmployesProduct", (SolicitudInfo.ImportEmployesProduct ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportSuplierProduct", (SolicitudInfo.ImportSuplierProduct ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("Overwrite", (SolicitudInfo.Overwrite ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("KeepFiles", (SolicitudInfo.KeepFiles ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroCFDIs", SolicitudInfo.NumeroCFDIs.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    HeaderData.Add(new CoreFoundation.Common.DataLayer.CLS_FieldValues("VerReporte", (SolicitudInfo.VerReporte ? 1 : 0).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));

                    // Id selects the row and is passed as it is. If it is 0 or matches no row, the
                    // result is whatever UpdateinBook returns for that case.
                    num_doc_solicitud = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, HeaderData, null, SolicitudInfo.Id, ConnectionString);
                }
                else
                    throw new Exception("No se recibio parametro para actualizar.");
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Insert: {0}", ex.Message));
            }
            return num_doc_solicitud;
        }
        /// <summary>
        /// Loads one request by NUM_DOC using the instance connection. A missing row counts as an
        /// error and throws "Datatable vacio" inside the GetEntityObjects prefix, unlike the (int,
        /// string) overload, which returns null.
        /// </summary>
        public CLS_SolicitudInfo GetEntityObject(long Id)
        {
            try
            {
                // Reloads the header table name on every call, which also refreshes the cached
                // field used by the queue and duplicate queries.
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Id is a long formatted straight into the SQL text, so only a number can
                    // reach the query here.
                    DataTable Data = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC={1}",
                    HeaderTableName, Id), ConnectionString);
                    if (Data != null && Data.Rows.Count > 0)
                    {
                        return GetEntityObject(Data.Rows[0]);
                    }
                    else
                        throw new Exception("Datatable vacio");
                }
                // Reached only when the book has no header table; the row-not-found case throws
                // earlier.
                throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].",
                    BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Same lookup, but against a connection string the caller supplies, and it returns null
        /// when the row is missing. The header table name is still resolved through MaestraDAL and
        /// not through _ConnectionStr, so the query works only where _ConnectionStr holds a table
        /// of that name.
        /// </summary>
        public CLS_SolicitudInfo GetEntityObject(int num_doc, string _ConnectionStr)
        {
            try
            {
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    DataTable Data = SqlHelper.ExecuteDatatable($"SELECT * FROM {HeaderTableName} WHERE NUM_DOC = {num_doc} ;",
                    _ConnectionStr);
                    if (Data != null && Data.Rows.Count > 0)
                    {
                        return GetEntityObject(Data.Rows[0]);
                    }
                    else
                        return null;
                }
                throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].",
                    BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Maps one header row to CLS_SolicitudInfo. Every listed column must exist in the row,
        /// because the DataRow indexer throws for an unknown column name. A column that exists but
        /// holds DBNull simply leaves that property at its default.
        /// </summary>
        public CLS_SolicitudInfo GetEntityObject(DataRow Row)
        {
            try
            {
                if (Row != null)
                {
                    CLS_SolicitudInfo SolicitudInfo = new CLS_SolicitudInfo();

                    // Numbers are read through ToString and int.Parse, so a value outside the int
                    // range or with a fraction throws and the whole mapping fails.
                    if (Row["NUM_DOC"] != DBNull.Value)
                        SolicitudInfo.Id = int.Parse(Row["NUM_DOC"].ToString());

                    // Dates go through ToString and DateTime.Parse, both under the current
                    // culture.
                    if (Row["FechaSolicitud"] != DBNull.Value)
                        SolicitudInfo.FechaSolicitud = DateTime.Parse(Row["FechaSolicitud"].ToString());
                    if (Row["FechaInicial"] != DBNull.Value)
                        SolicitudInfo.FechaInicial = DateTime.Parse(Row["FechaInicial"].ToString());
                    if (Row["FechaFinal"] != DBNull.Value)
                        SolicitudInfo.FechaFinal = DateTime.Parse(Row["FechaFinal"].ToString());

                    if (Row["RFCSolicitante"] != DBNull.Value)
                        SolicitudInfo.RFCSolicitante = Row["RFCSolicitante"].ToString();
                    if (Row["RFCEmisor"] != DBNull.Value)
                        SolicitudInfo.RFCEmisor = Row["RFCEmisor"].ToString();

                    if (Row["RFCReceptor"] != DBNull.Value)
                        SolicitudInfo.RFCReceptor = Row["RFCReceptor"].ToString();
                    if (Row["TipoSolicitud"] != DBNull.Value)
                        SolicitudInfo.TipoSolicitud = Row["TipoSolicitud"].ToString();

                    if (Row["IdSolicitud"] != DBNull.Value)
                        SolicitudInfo.IdSolicitud = Row["IdSolicitud"].ToString();
                    if (Row["CodEstatus"] != DBNull.Value)
                        SolicitudInfo.CodEstatus = Row["CodEstatus"].ToString();
                    if (Row["Mensaje"] != DBNull.Value)
                        SolicitudInfo.Mensaje = Row["Mensaje"].ToString();

                    if (Row["NumVerificaciones"] != DBNull.Value)
                        SolicitudInfo.NumVerificaciones = int.Parse(Row["NumVerificaciones"].ToString());
                    if (Row["EstatusAuditaNET"] != DBNull.Value)
                    {
                        // Enum.Parse accepts the stored number as text, even a number with no
                        // named member. For such a number Enum.GetName returns null, so
                        // DescEstatusAuditaNET ends up null.
                        SolicitudInfo.EstatusAuditaNET = (CLS_SolicitudInfo.Estatus)Enum.Parse(typeof(CLS_SolicitudInfo.Estatus), Row["EstatusAuditaNET"].ToString());
                        SolicitudInfo.DescEstatusAuditaNET = Enum.GetName(typeof(CLS_SolicitudInfo.Estatus), SolicitudInfo.EstatusAuditaNET);

                        // Only the waiting-for-download status gets the queue suffix. Example: a
                        // row in EsperaDescarga with PrioridadEnCola 3 gives DescEstatusAuditaNET
                        // "EsperaDescarga[3]".
                        if (SolicitudInfo.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.EsperaDescarga &&
                            Row["PrioridadEnCola"] != DBNull.Value)
                            SolicitudInfo.DescEstatusAuditaNET += string.Format("[{0}]", Row["PrioridadEnCola"].ToString());
                    }

                    // PrioridadEnCola is read for every status, not only for the waiting one.
                    if (Row["PrioridadEnCola"] != DBNull.Value)
                        SolicitudInfo.PrioridadEnCola = int.Parse(Row["PrioridadEnCola"].ToString());

                    // Convert.ToBoolean works on the raw value: numeric and bit values give true
                    // when nonzero, while a string column would need "True" or "False" text.
                    if (Row["ImportClients"] != DBNull.Value)
                        SolicitudInfo.ImportClients = Convert.ToBoolean(Row["ImportClients"]);
                    if (Row["ImportEmployes"] != DBNull.Value)
                        SolicitudInfo.ImportEmployes = Convert.ToBoolean(Row["ImportEmployes"]);
                    if (Row["ImportProducts"] != DBNull.Value)
                        SolicitudInfo.ImportProducts = Convert.ToBoolean(Row["ImportProducts"]);
                    if (Row["ImportSuppliers"] != DBNull.Value)
                        SolicitudInfo.ImportSuppliers = Convert.ToBoolean(Row["ImportSuppliers"]);
                    if (Row["ImportEmployesProduct"] != DBNull.Value)
                        SolicitudInfo.ImportEmployesProduct = Convert.ToBoolean(Row["ImportEmployesProduct"]);
                    if (Row["ImportSuplierProduct"] != DBNull.Value)
                        SolicitudInfo.ImportSuplierProduct = Convert.ToBoolean(Row["ImportSuplierProduct"]);
                    if (Row["Overwrite"] != DBNull.Value)
                        SolicitudInfo.Overwrite = Convert.ToBoolean(Row["Overwrite"]);
                    if (Row["KeepFiles"] != DBNull.Value)
                        SolicitudInfo.KeepFiles = Convert.ToBoolean(Row["KeepFiles"]);
                    if (Row["NumeroCFDIs"] != DBNull.Value)
                        SolicitudInfo.NumeroCFDIs = int.Parse(Row["NumeroCFDIs"].ToString());
                    if (Row["VerReporte"] != DBNull.Value)
                        SolicitudInfo.VerReporte = Convert.ToBoolean(Row["VerReporte"]);

                    return SolicitudInfo;
                }
                else
                    throw new Exception("No se recibio renglon para iniciar objecto");
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Same mapping as GetEntityObject(DataRow), but into CLS_SolicitudInfo02, plus two display
        /// fields. TipoComprobanteSolicitud comes from which RFC columns are filled, and
        /// EstatusGeneral with ColorStatus comes from grouping the status number. Changes to the
        /// shared columns must be made in both mappers.
        /// </summary>
        public CLS_SolicitudInfo02 GetEntityObject02(DataRow Row)
        {
            try
            {
                if (Row != null)
                {
                    CLS_SolicitudInfo02 SolicitudInfo02 = new CLS_SolicitudInfo02();

                    if (Row["NUM_DOC"] != DBNull.Value)
                        SolicitudInfo02.Id = int.Parse(Row["NUM_DOC"].ToString());

                    if (Row["FechaSolicitud"] != DBNull.Value)
                        SolicitudInfo02.FechaSolicitud = DateTime.Parse(Row["FechaSolicitud"].ToString());
                    if (Row["FechaInicial"] != DBNull.Value)
                        SolicitudInfo02.FechaInicial = DateTime.Parse(Row["FechaInicial"].ToString());
                    if (Row["FechaFinal"] != DBNull.Value)
                        SolicitudInfo02.FechaFinal = DateTime.Parse(Row["FechaFinal"].ToString());

                    if (Row["RFCSolicitante"] != DBNull.Value)
                        SolicitudInfo02.RFCSolicitante = Row["RFCSolicitante"].ToString();
                    if (Row["RFCEmisor"] != DBNull.Value)
                    {
                        SolicitudInfo02.RFCEmisor = Row["RFCEmisor"].ToString();
                        SolicitudInfo02.TipoComprobanteSolicitud = "Emitidos";
                    }
                    // The receptor check runs after the emisor check, so a row with both RFCs
                    // non-null ends as "Recibidos". A row with neither leaves
                    // TipoComprobanteSolicitud untouched.
                    if (Row["RFCReceptor"] != DBNull.Value)
                    {
                        SolicitudInfo02.RFCReceptor = Row["RFCReceptor"].ToString();
                        SolicitudInfo02.TipoComprobanteSolicitud = "Recibidos";
                    }
                    if (Row["TipoSolicitud"] != DBNull.Value)
                        SolicitudInfo02.TipoSolicitud = Row["TipoSolicitud"].ToString();

                    if (Row["IdSolicitud"] != DBNull.Value)
                        SolicitudInfo02.IdSolicitud = Row["IdSolicitud"].ToString();
                    if (Row["CodEstatus"] != DBNull.Value)
                        SolicitudInfo02.CodEstatus = Row["CodEstatus"].ToString();
                    if (Row["Mensaje"] != DBNull.Value)
                        SolicitudInfo02.Mensaje = Row["Mensaje"].ToString();

                    if (Row["NumVerificaciones"] != DBNull.Value)
                        SolicitudInfo02.NumVerificaciones = int.Parse(Row["NumVerificaciones"].ToString());
                    if (Row["EstatusAuditaNET"] != DBNull.Value)
                    {
                        // Convert.ToInt32 throws for non-numeric text before Enum.Parse runs. The
                        // numbers group as follows: 0, 1 and 2 give A/WHITE; 3, 7, 8, 9, 10, 15,
                        // 16, 17 and 20 give B/YELLOW; 11 and 19 give C/GREEN; 4, 5, 6, 12, 13,
                        // 14, 18 and 21 give D/RED. Any other number matches no case and leaves
                        // both fields as they were. The letter prefixes make the groups sort A to
                        // D as text.
                        switch (Convert.ToInt32(Row["EstatusAuditaNET"].ToString()))
                        {
                            case 0:
                                SolicitudInfo02.EstatusGeneral = "A) Solicitudes Enviadas";
                                SolicitudInfo02.ColorStatus = "WHITE";
                                break;
                            case 1:
                                SolicitudInfo02.EstatusGeneral = "A) Solicitudes Enviadas";
                                SolicitudInfo02.ColorStatus = "WHITE";
                                break;
                            case 2:
                                SolicitudInfo02.EstatusGeneral = "A) Solicitudes Enviadas";
                                SolicitudInfo02.ColorStatus = "WHITE";
                                break;
                            case 3:
                                SolicitudInfo02.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo02.ColorStatus = "YELLOW";
                                break;
                            case 20:
                                SolicitudInfo02.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo02.ColorStatus = "YELLOW";
                                break;
                            case 10:
                                SolicitudInfo02.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo02.ColorStatus = "YELLOW";
                                break;
                            case 7:
                                SolicitudInfo02.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo02.ColorStatus = "YELLOW";
                                break;
                            case 8:
                                SolicitudInfo02.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo02.ColorStatus = "YELLOW";
                                break;
                            case 9:
                                SolicitudInfo02.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo02.ColorStatus = "YELLOW";
                                break;
                            case 15:
                                SolicitudInfo02.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo02.ColorStatus = "YELLOW";
                                break;
                            case 17:
                                SolicitudInfo02.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo02.ColorStatus = "YELLOW";
                                break;
                            case 16:
                                SolicitudInfo02.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo02.ColorStatus = "YELLOW";
                                break;
                            case 11:
                                SolicitudInfo02.EstatusGeneral = "C) Finalizado";
                                SolicitudInfo02.ColorStatus = "GREEN";
                                break;
                            case 19:
                                SolicitudInfo02.EstatusGeneral = "C) Finalizado";
                                SolicitudInfo02.ColorStatus = "GREEN";
                                break;
                            case 4:
                                SolicitudInfo02.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo02.ColorStatus = "RED";
                                break;
                            case 5:
                                SolicitudInfo02.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo02.ColorStatus = "RED";
                                break;
                            case 6:
                                SolicitudInfo02.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo02.ColorStatus = "RED";
                                break;
                            case 12:
                                SolicitudInfo02.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo02.ColorStatus = "RED";
                                break;
                            case 13:
                                SolicitudInfo02.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo02.ColorStatus = "RED";
                                break;
                            case 14:
                                SolicitudInfo02.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo02.ColorStatus = "RED";
                                break;
                            case 18:
                                SolicitudInfo02.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo02.ColorStatus = "RED";
                                break;
                            case 21:
                                SolicitudInfo02.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo02.ColorStatus = "RED";
                                break;
                        }
                        // The raw status is parsed here as well, so both the group and the exact
                        // enum name are available. The EsperaDescarga suffix is added as in
                        // GetEntityObject(DataRow).
                        SolicitudInfo02.EstatusAuditaNET = (CLS_SolicitudInfo02.Estatus)Enum.Parse(typeof(CLS_SolicitudInfo02.Estatus), Row["EstatusAuditaNET"].ToString());
                        SolicitudInfo02.DescEstatusAuditaNET = Enum.GetName(typeof(CLS_SolicitudInfo02.Estatus), SolicitudInfo02.EstatusAuditaNET);

                        if (SolicitudInfo02.EstatusAuditaNET == CLS_SolicitudInfo02.Estatus.EsperaDescarga &&
                            Row["PrioridadEnCola"] != DBNull.Value)
                            SolicitudInfo02.DescEstatusAuditaNET += string.Format("[{0}]", Row["PrioridadEnCola"].ToString());
                    }

                    if (Row["PrioridadEnCola"] != DBNull.Value)
                        SolicitudInfo02.PrioridadEnCola = int.Parse(Row["PrioridadEnCola"].ToString());

                    if (Row["ImportClients"] != DBNull.Value)
                        SolicitudInfo02.ImportClients = Convert.ToBoolean(Row["ImportClients"]);
                    if (Row["ImportEmployes"] != DBNull.Value)
                        SolicitudInfo02.ImportEmployes = Convert.ToBoolean(Row["ImportEmployes"]);
                    if (Row["ImportProducts"] != DBNull.Value)
                        SolicitudInfo02.ImportProducts = Convert.ToBoolean(Row["ImportProducts"]);
                    if (Row["ImportSuppliers"] != DBNull.Value)
                        SolicitudInfo02.ImportSuppliers = Convert.ToBoolean(Row["ImportSuppliers"]);
                    if (Row["ImportEmployesProduct"] != DBNull.Value)
                        SolicitudInfo02.ImportEmployesProduct = Convert.ToBoolean(Row["ImportEmployesProduct"]);
                    if (Row["ImportSuplierProduct"] != DBNull.Value)
                        SolicitudInfo02.ImportSuplierProduct = Convert.ToBoolean(Row["ImportSuplierProduct"]);
                    if (Row["Overwrite"] != DBNull.Value)
                        SolicitudInfo02.Overwrite = Convert.ToBoolean(Row["Overwrite"]);
                    if (Row["KeepFiles"] != DBNull.Value)
                        SolicitudInfo02.KeepFiles = Convert.ToBoolean(Row["KeepFiles"]);
                    if (Row["NumeroCFDIs"] != DBNull.Value)
                        SolicitudInfo02.NumeroCFDIs = int.Parse(Row["NumeroCFDIs"].ToString());
                    if (Row["VerReporte"] != DBNull.Value)
                        SolicitudInfo02.VerReporte = Convert.ToBoolean(Row["VerReporte"]);

                    return SolicitudInfo02;
                }
                else
                    throw new Exception("No se recibio renglon para iniciar objecto");
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Returns every request whose EstatusAuditaNET equals any of the given numbers, mapped
        /// through GetEntityObject(DataRow). An empty array adds no filter and returns all rows
        /// with NUM_DOC above 0. A null array throws inside the foreach and comes back wrapped.
        /// </summary>
        public List<CLS_SolicitudInfo> GetEntityObjectByEstatus(int[] Estatus)
        {
            try
            {
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    List<CLS_SolicitudInfo> Solicitudes = new List<CLS_SolicitudInfo>();
                    string Query = string.Format("SELECT * FROM {0} WHERE NUM_DOC>0 ", HeaderTableName);
                    string W = string.Empty;

                    // Builds an OR chain, placing OR before every term except the first. Example:
                    // {3, 7} gives "  EstatusAuditaNET=3  OR EstatusAuditaNET=7 ", and the query
                    // ends with "WHERE NUM_DOC>0 AND (" followed by that text and a closing
                    // parenthesis.
                    foreach (int iEstatus in Estatus)
                    {
                        W += string.Format(" {2} {0}={1} ", "EstatusAuditaNET", iEstatus, !string.IsNullOrEmpty(W) ? "OR" : string.Empty);
                    }
                    if (!string.IsNullOrEmpty(W))
                    {
                        Query += string.Format("AND ({0})", W);
                    }
                    DataTable Data = SqlHelper.ExecuteDatatable(Query, ConnectionString);
                    // A null table gives an empty list rather than an error, but a row that fails
                    // to map aborts the whole call.
                    if (Data != null)
                    {
                        foreach (DataRow Row in Data.Rows)
                            Solicitudes.Add(GetEntityObject(Row));
                    }
                    return Solicitudes;
                }
                throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].",
                    BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByEstatus: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Same filter as GetEntityObjectByEstatus, but the rows go through GetEntityObject02, so
        /// callers get the grouped status and color.
        /// </summary>
        public List<CLS_SolicitudInfo02> GetEntityObjectByEstatus02(int[] Estatus)
        {
            try
            {
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    List<CLS_SolicitudInfo02> Solicitudes = new List<CLS_SolicitudInfo02>();
                    string Query = string.Format("SELECT * FROM {0} WHERE NUM_DOC>0 ", HeaderTableName);
                    string W = string.Empty;

                    foreach (int iEstatus in Estatus)
                    {
                        W += string.Format(" {2} {0}={1} ", "EstatusAuditaNET", iEstatus, !string.IsNullOrEmpty(W) ? "OR" : string.Empty);
                    }
                    if (!string.IsNullOrEmpty(W))
                    {
                        Query += string.Format("AND ({0})", W);
                    }
                    DataTable Data = SqlHelper.ExecuteDatatable(Query, ConnectionString);
                    if (Data != null)
                    {
                        foreach (DataRow Row in Data.Rows)
                            Solicitudes.Add(GetEntityObject02(Row));
                    }
                    return Solicitudes;
                }
                throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].",
                    BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByEstatus: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Selects requests whose FechaSolicitud lies between _start and _end, with both ends
        /// included. The bounds are written in the "s" format (yyyy-MM-ddTHH:mm:ss), so their time
        /// of day counts: an _end at midnight leaves out any later time on that day.
        /// </summary>
        public List<CLS_SolicitudInfo> GetEntityObjectByRank(DateTime _start, DateTime _end)
        {
            try
            {
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    List<CLS_SolicitudInfo> Solicitudes = new List<CLS_SolicitudInfo>();
                    DataTable Data = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC>0 AND {1}>='{2}' AND {1}<='{3}'",
                        HeaderTableName, "FechaSolicitud", _start.ToString("s"), _end.ToString("s")), ConnectionString);
                    if (Data != null)
                    {
                        foreach (DataRow Row in Data.Rows)
                            Solicitudes.Add(GetEntityObject(Row));
                    }
                    return Solicitudes;
                }
                throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].",
                    BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByEstatus: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Moves a request to the back of the queue and sets its status in one transaction.
        /// PrioridadEnCola becomes the table-wide maximum plus one, and the new value is then read
        /// back and returned. Example: if the highest priority is 4, the row gets 5 and the method
        /// returns 5. The maximum covers every row, including this one and rows in any status, and
        /// the table used is the cached HeaderTableName.
        /// </summary>
        public int SetPriority(CLS_SolicitudInfo _SolicitudInfo)
        {
            try
            {
                // The CATCH block only rolls back, so a SQL error inside the TRY is not re-raised
                // and the code returns 0 when no row comes back. It also returns 0 when NUM_DOC
                // matches nothing, or when every PrioridadEnCola is NULL, because MAX gives NULL
                // and NULL+1 stays NULL.
                DataTable Data = SqlHelper.ExecuteDatatable(string.Empty +
                    string.Format("BEGIN TRY {0}", "\n") +
                    string.Format("  BEGIN TRANSACTION {0}", "\n") +
                    string.Format("      UPDATE {0} SET {1}=(SELECT MAX({1})+1 FROM {0}), {2}={3} WHERE NUM_DOC={4} {5}",
                        HeaderTableName, "PrioridadEnCola", "EstatusAuditaNET", (int)_SolicitudInfo.EstatusAuditaNET, _SolicitudInfo.Id, "\n") +
                    string.Format("      SELECT {1} FROM {0} WHERE NUM_DOC={2} {3}", HeaderTableName, "PrioridadEnCola", _SolicitudInfo.Id, "\n") +
                    string.Format("  COMMIT TRANSACTION {0}", "\n") +
                    string.Format("END TRY {0}", "\n") +
                    string.Format("BEGIN CATCH {0}", "\n") +
                    string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n") +
                    string.Format("END CATCH {0}", "\n"), ConnectionString);
                if (Data == null)
                    return 0;
                if (Data.Rows.Count == 0)
                    return 0;
                // Reads the first column of the first row, which is the PrioridadEnCola selected
                // after the update.
                return Data.Rows[0][0] == DBNull.Value ? 0 : Convert.ToInt32(Data.Rows[0][0]);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("UpdateAllPriority: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Example: rows in Esperando or Reintento hold priorities 1, 2 and 3; removing the one at
        /// 2 turns 3 into 2 and sets the removed row to 0, while rows in other statuses keep their
        /// numbers. The shift must run before the zeroing, because its subquery reads this row's
        /// current priority; zeroing first would make it compare against 0 and shift every queued
        /// row. If Num_Doc matches no row, the subquery is NULL and nothing changes.
        /// </summary>
        public void RemovePriority(int Num_Doc)
        {
            try
            {
                // Takes a request out of the queue: every row in Esperando or Reintento queued
                // behind it moves up one slot, then its priority goes to 0. Both updates share one transaction, so
                // the queue is never left half shifted. SQL errors are caught inside the batch and
                // rolled back, so a failure here does not surface as an exception.
                SqlHelper.ExecuteNonQuery(string.Empty +
                    string.Format("BEGIN TRY {0}", "\n") +
                    string.Format("  BEGIN TRANSACTION {0}", "\n") +
                    string.Format("      UPDATE {0} SET {1}={1}-1 WHERE ({2} = {3} OR {2} = {4}) AND {1} > (SELECT {1} FROM {0} WHERE NUM_DOC={5}) {6}",
                     HeaderTableName, "PrioridadEnCola", "EstatusAuditaNET", (int)CLS_SolicitudInfo.Estatus.Esperando, (int)CLS_SolicitudInfo.Estatus.Reintento, Num_Doc, "\n") +
                    string.Format("      UPDATE {0} SET {1}=0 WHERE NUM_DOC={2} {3}",
                     HeaderTableName, "PrioridadEnCola", Num_Doc, "\n") +
                    string.Format("  COMMIT TRANSACTION {0}", "\n") +
                    string.Format("END TRY {0}", "\n") +
                    string.Format("BEGIN CATCH {0}", "\n") +
                    string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n") +
                    string.Format("END CATCH {0}", "\n"), ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("RemovePriority: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Lists the outcome of each item logged for one request. The request row joins its log
        /// rows in the gBitacoraSAT book through SolicitudIdSAT, and each log row optionally joins
        /// its gMaestraSAT record through IdgMaestraSAT = Num_doc. The result has one row per log
        /// row, and a log row without a master record still appears, with the master columns NULL.
        /// </summary>
        public DataTable GetResultBySolicitud(CLS_SolicitudInfo WSSolicitudInfo)
        {
            try
            {
                // The log book name is assembled as "gBitacoraSAT" and resolved to its header
                // table. The master table name gMaestraSAT, by contrast, is used literally and not
                // resolved.
                string HeaderTableName_Bitacora = MaestraDAL.GetHeaderTableName(string.Format("{0}SAT", "gBitacora"));

                if (string.IsNullOrEmpty(HeaderTableName_Bitacora))
                    throw new Exception("No existe el book  gBitacoraSAT");

                // UUID falls back to the first 36 characters of the log's FileNameSAT when the
                // master has no UUIDSAT. Descargado is the constant 1, Importado is 1 only when
                // the log's MessageSAT is exactly 'OK', and Resultado carries MessageSAT itself.
                // Columns are renamed for display; for example, FechaFacturacionSAT becomes
                // FechaEmision and CanceladoSAT becomes Estado. The placeholder numbers must stay
                // aligned with the argument list whenever columns change.
                return SqlHelper.ExecuteDatatable(string.Empty +
                        string.Format("SELECT ISNULL(M.{0},SUBSTRING(B.{28},1,36)) as [{1}],M.{2} as [{3}],M.{4} as [{5}],M.{6} as [{7}],M.{8} as [{9}],M.{10} as [{11}],M.{12} as [{13}],M.{14} as [{15}],M.{16} as [{17}],M.{18} as [{19}],M.{20} as [{21}],{22} as [{23}],{24} as [{25}],B.{26} as [{27}] ",
                         "UUIDSAT", "UUID", "RFCEmisorSAT", "RFCEmisor", "RazonSocialEmisorSAT", "RazonSocialEmisor", "RFCReceptorSAT", "RFCReceptor", "RazonSocialReceptorSAT", "RazonSocialReceptor",
                         "FechaFacturacionSAT", "FechaEmision", "FechaTimbradoSAT", "FechaTimbrado", "TotalSAT", "Total", "OrigenSAT", "Origen", "TipoComprobanteSAT", "TipoComprobante", "CanceladoSAT", "Estado",
                         "1", "Descargado", string.Format("case when B.{0} = 'OK' then 1 else 0 end ", "MessageSAT"), "Importado", "MessageSAT", "Resultado", "FileNameSAT") +
                        string.Format("FROM {0} S INNER JOIN {1} B ON S.{3} = {4} LEFT OUTER JOIN {2} M ON B.{5} = M.{6} ",
                         HeaderTableName, HeaderTableName_Bitacora, "gMaestraSAT", "NUM_DOC", "SolicitudIdSAT", "IdgMaestraSAT", "Num_doc") +
                        string.Format("WHERE S.NUM_DOC={0}", WSSolicitudInfo.Id)
                    , ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetResultBySolicitud: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Looks for a request that already covers the same query and is in Procesando, Terminado,
        /// EsperaDescarga or DescargasFinalizadas, and returns its NUM_DOC, or 0 when there is
        /// none. Requests in any other status never count as duplicates. The table used is the
        /// cached HeaderTableName.
        /// </summary>
        public int SolicitudExist(CLS_SolicitudInfo SolicitudInfo)
        {
            try
            {
                string Query = string.Format("SELECT NUM_DOC FROM {0} WHERE NUM_DOC>0", HeaderTableName);
                string W = string.Empty;
                W += string.Format(" AND ({0}={1}", "EstatusAuditaNET", (int)CLS_SolicitudInfo.Estatus.Procesando);
                W += string.Format(" OR {0}={1}", "EstatusAuditaNET", (int)CLS_SolicitudInfo.Estatus.Terminado);
                W += string.Format(" OR {0}={1}", "EstatusAuditaNET", (int)CLS_SolicitudInfo.Estatus.EsperaDescarga);
                W += string.Format(" OR {0}={1})", "EstatusAuditaNET", (int)CLS_SolicitudInfo.Estatus.DescargasFinalizadas);

                // Text filters apply only when the value is non-empty, with single quotes doubled.
                // An empty RFCEmisor therefore matches any emisor, so a request that gives only a
                // receptor finds any active request for that receptor with the same dates.
                if (!string.IsNullOrEmpty(SolicitudInfo.RFCEmisor))
                {
                    W += string.Format(" AND {0}='{1}' ", "RFCEmisor", SolicitudInfo.RFCEmisor.Replace("'", "''"));
                }
                if (!string.IsNullOrEmpty(SolicitudInfo.RFCReceptor))
                {
                    W += string.Format(" AND {0}='{1}' ", "RFCReceptor", SolicitudInfo.RFCReceptor.Replace("'", "''"));
                }
                // Both dates are always compared for exact equality in the "s" format, so a stored
                // value with a different time of day does not match.
                W += string.Format(" AND {0}='{1}'", "FechaInicial", SolicitudInfo.FechaInicial.ToString("s"));
                W += string.Format(" AND {0}='{1}'", "FechaFinal", SolicitudInfo.FechaFinal.ToString("s"));
                if (!string.IsNullOrEmpty(SolicitudInfo.TipoSolicitud))
                {
                    W += string.Format(" AND {0}='{1}'", "TipoSolicitud", SolicitudInfo.TipoSolicitud.Replace("'", "''"));
                }
                if (!string.IsNullOrEmpty(SolicitudInfo.RFCSolicitante))
                {
                    W += string.Format(" AND {0}='{1}'", "RFCSolicitante", SolicitudInfo.RFCSolicitante.Replace("'", "''"));
                }
                if (!string.IsNullOrEmpty(W))
                    Query += W;

                // There is no ORDER BY, so when several rows match, which NUM_DOC comes first is
                // up to the server.
                DataTable Data = SqlHelper.ExecuteDatatable(Query, ConnectionString);
                if (Data != null && Data.Rows.Count > 0)
                {
                    return Convert.ToInt32(Data.Rows[0]["NUM_DOC"].ToString());
                }
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("SolicitudExist: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns the e-book database connection string for the project, or an empty string when
        /// the project is not found. The corporate config is loaded from MinetraCorp.sys next to
        /// the executable the first time it is needed. A missing file throws an exception with no
        /// message.
        /// </summary>
        public static string getProject(int projectID)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraServer))
                {
                    if (!File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MinetraCorp.sys")))
                        throw new Exception();
                    PROCNASA.GLOBAL.CONFIG_CORP = new PROCNASA.BusinessLayer.CLS_ConfigCorp("MinetraCorp", AppDomain.CurrentDomain.BaseDirectory);
                    PROCNASA.GLOBAL.CONFIG_CORP.Read();
                }
                string stConn = string.Empty;
                // PROJECTID is an int, so formatting it into the SQL leaves only a number in the
                // query. The connection string is built from the decrypted Ebook fields of the
                // first matching row.
                DataTable Data = SqlHelper.ExecuteDatatable($"SELECT * FROM DBPROJECTS WHERE PROJECTID={projectID}",
                PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, 999);
                if (Data != null && Data.Rows.Count > 0)
                {
                    CLS_Project ProjectDAL = new CLS_Project();
                    CLS_ProjectInfo Project = ProjectDAL.GetEntityObjectDecrypt(Data.Rows[0]);
                    stConn = SqlHelper.BuildSQLConnectionString(Project.EbookServer, Project.EbookUser,
                        Project.EbookPassword, Project.EbookDatabase);
                }
                return stConn;
            }
            catch (Exception ex)
            {
                // Unlike most methods here, the wrapper message embeds ex.ToString(), so the
                // exception type and stack trace travel in the text.
                throw new Exception($"getProject: {ex}");
            }
        }

        /// <summary>
        /// Loads the corporate config the same way getProject does, then builds the connection
        /// string from the project's PasswordServer, PasswordUser, PasswordPassword and
        /// PasswordDatabase fields instead of the Ebook ones. It returns an empty string when
        /// PROJECTID has no row, and a missing MinetraCorp.sys throws an exception whose message is
        /// empty.
        /// </summary>
        public static string getConecctionPass(int projectID)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraServer))
                {
                    if (!File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MinetraCorp.sys")))
                        throw new Exception();
                    PROCNASA.GLOBAL.CONFIG_CORP = new PROCNASA.BusinessLayer.CLS_ConfigCorp("MinetraCorp", AppDomain.CurrentDomain.BaseDirectory);
                    PROCNASA.GLOBAL.CONFIG_CORP.Read();
                }
                string stConn = string.Empty;
                DataTable Data = SqlHelper.ExecuteDatatable($"SELECT * FROM DBPROJECTS WHERE PROJECTID={projectID}",
                PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, 999);
                if (Data != null && Data.Rows.Count > 0)
                {
                    CLS_Project ProjectDAL = new CLS_Project();
                    CLS_ProjectInfo Project = ProjectDAL.GetEntityObjectDecrypt(Data.Rows[0]);
                    stConn = SqlHelper.BuildSQLConnectionString(Project.PasswordServer, Project.PasswordUser, Project.PasswordPassword, Project.PasswordDatabase);
                }
                return stConn;
            }
            catch (Exception ex)
            {
                throw new Exception($"getProject: {ex}");
            }
        }

        /// <summary>
        /// Returns the projects the current user (PROCNASA.GLOBAL.gUsuario.Iniciales) may open,
        /// keeping only those whose e-book database passes a connection check and contains a
        /// gMaestraSAT book. It throws when the user has no projects at all, but can return an
        /// empty table once filtering removes every row.
        /// </summary>
        public DataTable getAllUserDBMINETRAconAuditaNet()
        {
            try
            {
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA bookDAL = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();

                // This call comes first because it also loads CONFIG_CORP when its server is
                // blank. GetProjectInfoById below relies on that, since it reads the corporate
                // connection string without loading the config.
                DataTable dbProjects = GetProjectsWithModuleByUserInitials(string.Empty,
                    PROCNASA.GLOBAL.gUsuario.Iniciales);
                if (dbProjects == null || dbProjects.Rows.Count <= 0)
                    throw new Exception("No se obtuvieron los registros de GalnoLor");

                // Walks the rows from last to first, so RemoveAt never shifts a row that has not
                // been visited yet.
                for (int ro = dbProjects.Rows.Count - 1; ro >= 0; ro--)
                {
                    // A PROJECTID without a DBPROJECTS row yields null here, and reading its
                    // fields then ends the whole call with a wrapped exception.
                    CLS_ProjectInfo Project = GetProjectInfoById(Convert.ToInt32(dbProjects.Rows[ro]["PROJECTID"]));
                    string stConn = SqlHelper.BuildSQLConnectionString(Project.EbookServer, Project.EbookUser,
                        Project.EbookPassword, Project.EbookDatabase);
                    if (!SqlHelper.VerifyDatabaseConnection(stConn))
                    {
                        dbProjects.Rows.RemoveAt(ro);
                        continue;
                    }

                    // One CLS_MAESTRA instance is reused; setting its ConnectionString points the
                    // book lookup at this project's database before asking for gMaestraSAT.
                    bookDAL.ConnectionString = stConn;
                    if (string.IsNullOrWhiteSpace(bookDAL.GetHeaderTableName("gMaestraSAT")))
                        dbProjects.Rows.RemoveAt(ro);
                }
                return dbProjects;
            }
            catch (Exception ex)
            {
                throw new Exception("getAllUserDBMINETRAconAuditaNet: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns PROJECTNAME and PROJECTID for every project the user may open, through either a
        /// direct permit or a permit held by any group the user belongs to. The corporate config is
        /// loaded first when its server is blank, as in getProject.
        /// </summary>
        public static DataTable GetProjectsWithModuleByUserInitials(string ModuleName, string UserInitials)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraServer))
                {
                    if (!File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MinetraCorp.sys")))
                        throw new Exception();
                    PROCNASA.GLOBAL.CONFIG_CORP = new PROCNASA.BusinessLayer.CLS_ConfigCorp("MinetraCorp", AppDomain.CurrentDomain.BaseDirectory);
                    PROCNASA.GLOBAL.CONFIG_CORP.Read();
                }
                System.Text.StringBuilder sb = new System.Text.StringBuilder();
                // Initials go in as a quoted literal with single quotes doubled. Null becomes an
                // empty string, which matches only rows whose initials are empty.
                sb.AppendLine("DECLARE @USUARIO NVARCHAR(50); SET @USUARIO='" + (UserInitials ?? string.Empty).Replace("'", "''") + "';");
                // The permit tables hold project keys under the alias PROJECTID, and these are
                // matched against DBPROJECTS.PROJECTKEY below. The PROJECTID in the result comes
                // from DBPROJECTS itself.
                sb.AppendLine("SELECT PROJECTKEY AS PROJECTID INTO #UP FROM DBPROJECTPERMIT WHERE INICIALES=@USUARIO AND PERMIT=1");
                sb.AppendLine("SELECT GROUP_NAME INTO #USERGROUPS FROM DBREL_GROUP_USER WHERE INICPW=@USUARIO");
                sb.AppendLine("SELECT PROJECT_CODE AS PROJECTID INTO #GP FROM DBPROJECT_PERMIT_GROUPS INNER JOIN #USERGROUPS ON PERMIT=1 AND GROUP_CODE=GROUP_NAME");
                // UNION removes duplicates, so a project granted both directly and through a group
                // appears only once.
                sb.AppendLine("SELECT PROJECTID INTO #P FROM #UP UNION SELECT PROJECTID FROM #GP");
                // COLLATE DATABASE_DEFAULT keeps the comparison between the temp-table column and
                // DBPROJECTS.PROJECTKEY from failing when tempdb and the database use different
                // collations.
                sb.AppendLine("SELECT DBPROJECTS.PROJECTNAME, DBPROJECTS.PROJECTID  INTO #PROJECTS FROM #P INNER JOIN DBPROJECTS ON #P.PROJECTID COLLATE DATABASE_DEFAULT=DBPROJECTS.PROJECTKEY");
                // The SELECT INTO statements return no result sets, so this SELECT is the only one
                // the batch yields.
                sb.AppendLine("SELECT * FROM #PROJECTS");
                sb.AppendLine("DROP TABLE #UP");
                sb.AppendLine("DROP TABLE #USERGROUPS");
                sb.AppendLine("DROP TABLE #GP");
                sb.AppendLine("DROP TABLE #P");
                sb.AppendLine("DROP TABLE #PROJECTS");

                return SqlHelper.ExecuteDatatable(sb.ToString(), PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception("GetProjectsWithModuleByUser: " + ex.Message);
            }
        }
        /// <summary>
        /// Reads one DBPROJECTS row through the corporate connection string and decrypts it, or
        /// returns null when none matches. It does not load CONFIG_CORP itself, so a call made
        /// before the config is read runs against an unset connection string.
        /// </summary>
        public static CLS_ProjectInfo GetProjectInfoById(int projectID)
        {
            try
            {
                DataTable Data = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM DBPROJECTS WHERE PROJECTID={0}", projectID)
                         , PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, 999);
                if (Data != null && Data.Rows.Count > 0)
                {
                    CLS_Project ProjectDAL = new CLS_Project();
                    return ProjectDAL.GetEntityObjectDecrypt(Data.Rows[0]);
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetProjectInfoById: {0}", ex));
            }
        }
    }
}
