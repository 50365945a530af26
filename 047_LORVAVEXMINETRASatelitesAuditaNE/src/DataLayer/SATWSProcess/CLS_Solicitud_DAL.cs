/*
 * Stores and reads SAT download requests in one book, whose physical header table name is looked
 * up at run time through CLS_MAESTRA. Writes go through Functions.InsertinBook and
 * Functions.UpdateinBook, while reads build SQL text directly and turn each row into a
 * CLS_SolicitudInfo or CLS_SolicitudInfo02 through the two row mappers. The same instance also
 * keeps the download-queue priorities, joins a request with its log and master rows, looks for an
 * existing equivalent request and builds day-by-day status summaries. Static helpers read the
 * corporate configuration file into the global CONFIG_CORP and query the corporate database for a
 * user's permitted projects and their connection strings. Most query methods refresh the cached
 * header table name first, but several only read it, so they rely on the constructor or an earlier
 * call having set it.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    /// <summary>
    /// Works on one book, BookName. Each instance carries its own connection string, master-data
    /// helper and cached header table name. Several methods replace the helper or the cached name
    /// as a side effect, so an instance used once against another database keeps pointing there for
    /// the methods that only read those fields.
    /// </summary>
    internal class CLS_Solicitud_DAL
    {
        #region VARIABLES
        /// <summary>
        /// Logical book name given to GetHeaderTableName and to the book insert and update helpers.
        /// The physical table is whatever name the master data maps it to, so no SQL in this class
        /// names the table directly.
        /// </summary>
        public const string BookName = "SATWSSolicitud";
        /// <summary>
        /// Default connection for the instance queries and for the book writes. Methods that take
        /// their own connection argument use that argument for the query instead. In
        /// GetSolicitudesByProject, a parameter with the same name hides this property.
        /// </summary>
        public string ConnectionString { get; set; }
        /// <summary>
        /// Stays null when the constructor finds no system connection string. Any later method that
        /// calls GetHeaderTableName on it then throws NullReferenceException inside its try block,
        /// and the caller sees only that method's prefixed message. getSolicitudInfobyIDandProject
        /// replaces this instance with one bound to another database.
        /// </summary>
        public CLS_MAESTRA MaestraDAL = null;
        /// <summary>
        /// Cached physical table name shared by every query. Most methods reassign it before use.
        /// SetPriority, RemovePriority, GetResultBySolicitud, SolicitudExist, getEstatus,
        /// GetCantidadIntentos and GetSolicitudesNoFinalizadas read it as it stands, so they use
        /// whatever the constructor or the last refreshing call stored.
        /// </summary>
        private string HeaderTableName = null;
        /// <summary>
        /// Holds the last result of verificarAuditaNet; no other member reads or writes it.
        /// </summary>
        private int valor = 0;
        #endregion

        #region CONSTRUCTORES

        /// <summary>
        /// Sets the connection, the helper and the header name together, and only when the global
        /// system connection string is non-empty. Fetching the header name here lets the methods
        /// that never refresh it work straight after construction.
        /// </summary>
        public CLS_Solicitud_DAL()
        {
            if (!String.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                ConnectionString = CONFIG.SystemConnectionString;
                MaestraDAL = new CLS_MAESTRA();
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
            }
        }

        #endregion

        #region METODOS
        /// <summary>
        /// Doubles each single quote so the value can sit inside a T-SQL string literal, and
        /// returns null unchanged. For example, O'Neil becomes O''Neil, which SQL Server reads back
        /// as O'Neil. Every text value placed between quotes in this class passes through here;
        /// numeric values are placed bare.
        /// </summary>
        private static String EscaparTexto(String Valor)
        {
            return Valor == null ? null : Valor.Replace("'", "''");
        }

        /// <summary>
        /// Writes a new row to the book from the given request and returns whatever InsertinBook
        /// returns. A null argument throws, and the catch below turns that into "Insert: No se
        /// recibio parametro para agregar.".
        /// </summary>
        public int Insert(CLS_SolicitudInfo SolicitudInfo)
        {
            try
            {
                if (SolicitudInfo != null)
                {
                    // Each entry pairs a column name, the value as text and a field type that
                    // tells the book layer how to write it. This list, the one in Update and the
                    // columns read in GetEntityObject have to stay in step: a column added to only
                    // one of them is written but never read back, or read but never written.
                    List<CLS_FieldValues> lstCampos = new List<CLS_FieldValues>();
                    // Dates are sent as DateTime.ToString() with no format, so the text follows
                    // the current culture. GetEntityObject reads them back with DateTime.Parse,
                    // which also uses the current culture.
                    lstCampos.Add(new CLS_FieldValues("FechaSolicitud", SolicitudInfo.FechaSolicitud.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha));
                    lstCampos.Add(new CLS_FieldValues("FechaInicial", SolicitudInfo.FechaInicial.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha));
                    lstCampos.Add(new CLS_FieldValues("FechaFinal", SolicitudInfo.FechaFinal.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha));
                    lstCampos.Add(new CLS_FieldValues("RFCSolicitante", SolicitudInfo.RFCSolicitante, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    lstCampos.Add(new CLS_FieldValues("RFCEmisor", SolicitudInfo.RFCEmisor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    lstCampos.Add(new CLS_FieldValues("RFCReceptor", SolicitudInfo.RFCReceptor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    lstCampos.Add(new CLS_FieldValues("TipoSolicitud", SolicitudInfo.TipoSolicitud, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    lstCampos.Add(new CLS_FieldValues("IdSolicitud", SolicitudInfo.IdSolicitud, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    lstCampos.Add(new CLS_FieldValues("CodEstatus", SolicitudInfo.CodEstatus, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    lstCampos.Add(new CLS_FieldValues("Mensaje", SolicitudInfo.Mensaje, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    lstCampos.Add(new CLS_FieldValues("NumVerificaciones", SolicitudInfo.NumVerificaciones.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    // The status enum is stored as its integer value. GetEntityObject turns it
                    // back with Enum.Parse on that number.
                    lstCampos.Add(new CLS_FieldValues("EstatusAuditaNET", ((int)SolicitudInfo.EstatusAuditaNET).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    // Each flag is stored as 1 or 0. The comparison with true means any value
                    // other than true is written as 0. Convert.ToBoolean turns the stored value
                    // back into a flag when the row is read.
                    lstCampos.Add(new CLS_FieldValues("ImportClients", SolicitudInfo.ImportClients == true ? 1.ToString() : 0.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("ImportEmployes", SolicitudInfo.ImportEmployes == true ? 1.ToString() : 0.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("ImportProducts", SolicitudInfo.ImportProducts == true ? 1.ToString() : 0.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("ImportSuppliers", SolicitudInfo.ImportSuppliers == true ? 1.ToString() : 0.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("ImportEmployesProduct", SolicitudInfo.ImportEmployesProduct == true ? 1.ToString() : 0.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("ImportSuplierProduct", SolicitudInfo.ImportSuplierProduct == true ? 1.ToString() : 0.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("Overwrite", SolicitudInfo.Overwrite == true ? 1.ToString() : 0.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("KeepFiles", SolicitudInfo.KeepFiles == true ? 1.ToString() : 0.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("NumeroCFDIs", SolicitudInfo.NumeroCFDIs.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("VerReporte", SolicitudInfo.VerReporte == true ? 1.ToString() : 0.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("IdSolicitudUsuario", SolicitudInfo.IdSolicitudUsuario, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    lstCampos.Add(new CLS_FieldValues("Padre", SolicitudInfo.Padre.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    // The null third argument is passed through to the book layer unchanged, and
                    // the book helper's return value is returned to the caller unchanged.
                    return Functions.InsertinBook(BookName, lstCampos, null, ConnectionString);
                }
                else
                    throw new Exception("No se recibio parametro para agregar.");
            }
            catch (Exception ex)
            {
                // The message is rewrapped with a method prefix. Only the text survives, with no
                // inner exception or original stack trace, as in most methods here.
                throw new Exception(String.Format("Insert: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Rewrites all 24 columns of the row identified by SolicitudInfo.Id, which GetEntityObject
        /// fills from NUM_DOC, so an object must come from a read (or carry a known document
        /// number) before it can be updated. Null input throws like Insert.
        /// </summary>
        public int Update(CLS_SolicitudInfo SolicitudInfo)
        {
            try
            {
                if (SolicitudInfo != null)
                {
                    List<CLS_FieldValues> lstCampos = new List<CLS_FieldValues>();
                    lstCampos.Add(new CLS_FieldValues("FechaSolicitud", SolicitudInfo.FechaSolicitud.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha));
                    lstCampos.Add(new CLS_FieldValues("FechaInicial", SolicitudInfo.FechaInicial.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha));
                    lstCampos.Add(new CLS_FieldValues("FechaFinal", SolicitudInfo.FechaFinal.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha));
                    lstCampos.Add(new CLS_FieldValues("RFCSolicitante", SolicitudInfo.RFCSolicitante, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    lstCampos.Add(new CLS_FieldValues("RFCEmisor", SolicitudInfo.RFCEmisor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    lstCampos.Add(new CLS_FieldValues("RFCReceptor", SolicitudInfo.RFCReceptor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    lstCampos.Add(new CLS_FieldValues("TipoSolicitud", SolicitudInfo.TipoSolicitud, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    lstCampos.Add(new CLS_FieldValues("IdSolicitud", SolicitudInfo.IdSolicitud, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    lstCampos.Add(new CLS_FieldValues("CodEstatus", SolicitudInfo.CodEstatus, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    lstCampos.Add(new CLS_FieldValues("Mensaje", SolicitudInfo.Mensaje, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    lstCampos.Add(new CLS_FieldValues("NumVerificaciones", SolicitudInfo.NumVerificaciones.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("EstatusAuditaNET", ((int)SolicitudInfo.EstatusAuditaNET).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("ImportClients", SolicitudInfo.ImportClients == true ? 1.ToString() : 0.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("ImportEmployes", SolicitudInfo.ImportEmployes == true ? 1.ToString() : 0.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("ImportProducts", SolicitudInfo.ImportProducts == true ? 1.ToString() : 0.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("ImportSuppliers", SolicitudInfo.ImportSuppliers == true ? 1.ToString() : 0.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("ImportEmployesProduct", SolicitudInfo.ImportEmployesProduct == true ? 1.ToString() : 0.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("ImportSuplierProduct", SolicitudInfo.ImportSuplierProduct == true ? 1.ToString() : 0.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("Overwrite", SolicitudInfo.Overwrite == true ? 1.ToString() : 0.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("KeepFiles", SolicitudInfo.KeepFiles == true ? 1.ToString() : 0.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("NumeroCFDIs", SolicitudInfo.NumeroCFDIs.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("VerReporte", SolicitudInfo.VerReporte == true ? 1.ToString() : 0.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                    lstCampos.Add(new CLS_FieldValues("IdSolicitudUsuario", SolicitudInfo.IdSolicitudUsuario, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    // Unlike Insert, Padre is passed as it is, without calling ToString.
                    lstCampos.Add(new CLS_FieldValues("Padre", SolicitudInfo.Padre, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto));
                    // The document number goes to UpdateinBook as a separate key argument; it is
                    // not one of the listed fields.
                    return Functions.UpdateinBook(BookName, lstCampos, null, SolicitudInfo.Id, ConnectionString);
                }
                else
                    throw new Exception("No se recibio parametro para actualizar.");
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("Insert: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Loads the request whose NUM_DOC equals Id. A missing header table and an empty result
        /// both throw, so this overload never returns null; a missing row ends as
        /// "GetEntityObjects: Datatable vacio".
        /// </summary>
        public CLS_SolicitudInfo GetEntityObject(long Id)
        {
            try
            {
                //SE REALIZO EL CAMBIO TODOS LOS QUERY DEL MODULO OBTENIAN EL ENCABEZADO DE LA TABLA AL INICIALIZAR, LO REALIZAN EN ESTA FUNCION TODAS LAS QUERYS
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Id is numeric, so it is placed unquoted. The condition has no NUM_DOC > 0
                    // filter; the caller picks the exact document.
                    DataTable dtResultado = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", HeaderTableName, Id), ConnectionString);
                    if (dtResultado != null && dtResultado.Rows.Count > 0)
                        return GetEntityObject(dtResultado.Rows[0]);
                    else
                        throw new Exception("Datatable vacio");
                }
                else
                    throw new Exception(String.Format("No encontré la tabla de encabezado del book [{0}].", CLS_Solicitud_DAL.BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObjects: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Looks a request up by its IdSolicitud text and returns the first matching row, or null
        /// when nothing matches.
        /// </summary>
        public CLS_SolicitudInfo GetEntityObjectId(string IdSolicitud)
        {
            try
            {
                //SE REALIZO EL CAMBIO TODOS LOS QUERY DEL MODULO OBTENIAN EL ENCABEZADO DE LA TABLA AL INICIALIZAR, LO REALIZAN EN ESTA FUNCION TODAS LAS QUERYS
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                // There is no check for an empty header name here, unlike the numeric overload; if
                // the name is empty, the resulting SQL error surfaces through the catch. NUM_DOC >
                // 0 limits the search to rows with a positive document number.
                DataTable dtResultado = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND IdSolicitud='{1}'", HeaderTableName, EscaparTexto(IdSolicitud)), ConnectionString);
                // The else belongs to the inner if. Both a null table and an empty table therefore
                // end in a null return, either through that else or through the final return.
                if (dtResultado != null)
                    if (dtResultado.Rows.Count > 0)
                        return GetEntityObject(dtResultado.Rows[0]);
                else
                    return null;

                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObjects: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Loads by document number against a caller-supplied database and returns null, not an
        /// error, when the row is missing. A missing header name still throws.
        /// </summary>
        public CLS_SolicitudInfo GetEntityObject(int num_doc, String _ConnectionStr)
        {
            try
            {
                //SE REALIZO EL CAMBIO TODOS LOS QUERY DEL MODULO OBTENIAN EL ENCABEZADO DE LA TABLA AL INICIALIZAR, LO REALIZAN EN ESTA FUNCION TODAS LAS QUERYS
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // The header name comes from MaestraDAL on the instance's own connection,
                    // while the rows come from _ConnectionStr. Both databases must therefore use
                    // the same physical table name for the book.
                    DataTable dtResultado = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} ;", HeaderTableName, num_doc), _ConnectionStr);
                    if (dtResultado != null)
                        if (dtResultado.Rows.Count > 0)
                            return GetEntityObject(dtResultado.Rows[0]);
                        else
                            return null;
                }
                else
                    throw new Exception(String.Format("No encontré la tabla de encabezado del book [{0}].", CLS_Solicitud_DAL.BookName));

                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObjects: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Turns one header-table row into a CLS_SolicitudInfo. Each column named below must exist
        /// in the row, because the DataRow indexer throws for an unknown column. A DBNull value
        /// leaves the property at its default. Any parse failure comes back as "GetEntityObjects:
        /// ..." with the parser's message.
        /// </summary>
        public CLS_SolicitudInfo GetEntityObject(DataRow Row)
        {
            try
            {
                if (Row != null)
                {
                    CLS_SolicitudInfo SolicitudInfo = new CLS_SolicitudInfo();
                    // Numeric columns go through ToString and Int32.Parse, so a value outside the
                    // int range, or one with decimals, fails here instead of being truncated.
                    if (Row["NUM_DOC"] != DBNull.Value)
                        SolicitudInfo.Id = Int32.Parse(Row["NUM_DOC"].ToString());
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
                        SolicitudInfo.IdSolicitud = Row["IdSolicitud"].ToString() ;
                    if (Row["CodEstatus"] != DBNull.Value)
                        SolicitudInfo.CodEstatus = Row["CodEstatus"].ToString() ;
                    if (Row["Mensaje"] != DBNull.Value)
                        SolicitudInfo.Mensaje = Row["Mensaje"].ToString() ;
                    if (Row["NumVerificaciones"] != DBNull.Value)
                        SolicitudInfo.NumVerificaciones = Int32.Parse(Row["NumVerificaciones"].ToString());
                    if (Row["EstatusAuditaNET"] != DBNull.Value)
                    {
                        // Enum.Parse accepts the numeric text and yields that value even when the
                        // enum defines no member for it. In that case Enum.GetName returns null,
                        // so DescEstatusAuditaNET is null for an unknown code.
                        SolicitudInfo.EstatusAuditaNET = (SolicitudSAT.Status)Enum.Parse(typeof(SolicitudSAT.Status), Row["EstatusAuditaNET"].ToString());
                        SolicitudInfo.DescEstatusAuditaNET = Enum.GetName(typeof(SolicitudSAT.Status), SolicitudInfo.EstatusAuditaNET);
                        // A request waiting for download shows its queue position in the
                        // description. For example, the status EsperaDescarga with PrioridadEnCola
                        // 3 becomes "EsperaDescarga[3]". With no priority stored, the plain name
                        // stays.
                        if (SolicitudInfo.EstatusAuditaNET == SolicitudSAT.Status.EsperaDescarga)
                            if (Row["PrioridadEnCola"] != DBNull.Value)
                                SolicitudInfo.DescEstatusAuditaNET += String.Format("[{0}]", Row["PrioridadEnCola"].ToString());
                    }
                    if (Row["PrioridadEnCola"] != DBNull.Value)
                        SolicitudInfo.PrioridadEnCola = Int32.Parse(Row["PrioridadEnCola"].ToString());
                    // Convert.ToBoolean accepts a bit column, and also integer 0 or 1, which
                    // matches the 1 or 0 that Insert and Update write.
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
                        SolicitudInfo.NumeroCFDIs = Int32.Parse(Row["NumeroCFDIs"].ToString());
                    if (Row["VerReporte"] != DBNull.Value)
                        SolicitudInfo.VerReporte = Convert.ToBoolean(Row["VerReporte"]);
                    if (Row["IdSolicitudUsuario"] != DBNull.Value)
                        SolicitudInfo.IdSolicitudUsuario = Row["IdSolicitudUsuario"].ToString();
                    if (Row["Padre"] != DBNull.Value)
                        SolicitudInfo.Padre = Row["Padre"].ToString();
                    return SolicitudInfo;
                }
                else
                    throw new Exception("No se recibio renglon para iniciar objecto");
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObjects: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Same mapping as GetEntityObject but into CLS_SolicitudInfo02. It adds a direction label,
        /// a display group and a colour derived from the status, and it does not read
        /// IdSolicitudUsuario or Padre.
        /// </summary>
        public CLS_SolicitudInfo02 GetEntityObject02(DataRow Row)
        {
            try
            {
                if (Row != null)
                {
                    CLS_SolicitudInfo02 SolicitudInfo = new CLS_SolicitudInfo02();
                    if (Row["NUM_DOC"] != DBNull.Value)
                        SolicitudInfo.Id = Int32.Parse(Row["NUM_DOC"].ToString());
                    if (Row["FechaSolicitud"] != DBNull.Value)
                        SolicitudInfo.FechaSolicitud = DateTime.Parse(Row["FechaSolicitud"].ToString());
                    if (Row["FechaInicial"] != DBNull.Value)
                        SolicitudInfo.FechaInicial = DateTime.Parse(Row["FechaInicial"].ToString());
                    if (Row["FechaFinal"] != DBNull.Value)
                        SolicitudInfo.FechaFinal = DateTime.Parse(Row["FechaFinal"].ToString());
                    if (Row["RFCSolicitante"] != DBNull.Value)
                        SolicitudInfo.RFCSolicitante = Row["RFCSolicitante"].ToString();
                    // The direction label depends on which RFC column holds a value, not on the
                    // value itself.
                    if (Row["RFCEmisor"] != DBNull.Value)
                    {
                        SolicitudInfo.RFCEmisor = Row["RFCEmisor"].ToString();
                        SolicitudInfo.TipoComprobanteSolicitud = "Emitidos";
                    }
                    // This check runs after the emitter check, so a row with both RFCs set ends as
                    // "Recibidos".
                    if (Row["RFCReceptor"] != DBNull.Value)
                    {
                        SolicitudInfo.RFCReceptor = Row["RFCReceptor"].ToString();
                        SolicitudInfo.TipoComprobanteSolicitud = "Recibidos";
                    }


                    if (Row["TipoSolicitud"] != DBNull.Value)
                        SolicitudInfo.TipoSolicitud = Row["TipoSolicitud"].ToString();
                    if (Row["IdSolicitud"] != DBNull.Value)
                    {
                        SolicitudInfo.IdSolicitud = Row["IdSolicitud"].ToString();
                    }
                    if (Row["CodEstatus"] != DBNull.Value)
                        SolicitudInfo.CodEstatus = Row["CodEstatus"].ToString();
                    if (Row["Mensaje"] != DBNull.Value)
                        SolicitudInfo.Mensaje = Row["Mensaje"].ToString();
                    if (Row["NumVerificaciones"] != DBNull.Value)
                        SolicitudInfo.NumVerificaciones = Int32.Parse(Row["NumVerificaciones"].ToString());
                    if (Row["EstatusAuditaNET"] != DBNull.Value)
                    {
                        // Groups the numeric status into four display buckets whose letter
                        // prefixes sort in the order A to D: 0 to 2 are sent (white); 3, 7, 8, 9,
                        // 10, 15, 16, 17 and 20 are in process (yellow); 11 and 19 are finished
                        // (green); 4, 5, 6, 12, 13, 14, 18 and 21 are errors (red). Any other
                        // code, 29 for instance, leaves both properties at their defaults. A
                        // non-numeric value makes Convert.ToInt32 throw.
                        switch (Convert.ToInt32(Row["EstatusAuditaNET"].ToString()))
                        {
                            case 0:SolicitudInfo.EstatusGeneral = "A) Solicitudes Enviadas";
                                SolicitudInfo.ColorStatus = "WHITE";
                                break;
                            case 1:
                                SolicitudInfo.EstatusGeneral = "A) Solicitudes Enviadas";
                                SolicitudInfo.ColorStatus = "WHITE";
                                break;
                            case 2:
                                SolicitudInfo.EstatusGeneral = "A) Solicitudes Enviadas";
                                SolicitudInfo.ColorStatus = "WHITE";
                                break;
                            case 3:
                                SolicitudInfo.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo.ColorStatus = "YELLOW";
                                break;
                            case 20:
                                SolicitudInfo.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo.ColorStatus = "YELLOW";
                                break;
                            case 10:
                                SolicitudInfo.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo.ColorStatus = "YELLOW";
                                break;
                            case 7:
                                SolicitudInfo.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo.ColorStatus = "YELLOW";
                                break;
                            case 8:
                                SolicitudInfo.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo.ColorStatus = "YELLOW";
                                break;
                            case 9:
                                SolicitudInfo.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo.ColorStatus = "YELLOW";
                                break;
                            case 15:
                                SolicitudInfo.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo.ColorStatus = "YELLOW";
                                break;
                            case 17:
                                SolicitudInfo.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo.ColorStatus = "YELLOW";
                                break;
                            case 16:
                                SolicitudInfo.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo.ColorStatus = "YELLOW";
                                break;
                            case 11:
                                SolicitudInfo.EstatusGeneral = "C) Finalizado";
                                SolicitudInfo.ColorStatus = "GREEN";
                                break;
                            case 19:
                                SolicitudInfo.EstatusGeneral = "C) Finalizado";
                                SolicitudInfo.ColorStatus = "GREEN";
                                break;

                            case 4:
                                SolicitudInfo.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo.ColorStatus = "RED";
                                break;
                            case 5:
                                SolicitudInfo.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo.ColorStatus = "RED";
                                break;
                            case 6:
                                SolicitudInfo.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo.ColorStatus = "RED";
                                break;
                            case 12:
                                SolicitudInfo.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo.ColorStatus = "RED";
                                break;
                            case 13:
                                SolicitudInfo.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo.ColorStatus = "RED";
                                break;
                            case 14:
                                SolicitudInfo.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo.ColorStatus = "RED";
                                break;
                            case 18:
                                SolicitudInfo.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo.ColorStatus = "RED";
                                break;
                            case 21:
                                SolicitudInfo.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo.ColorStatus = "RED";
                                break;

                        }
                        // Same parse, name and priority-suffix pattern as GetEntityObject, but
                        // against the CLS_SolicitudInfo02.Estatus enum.
                        SolicitudInfo.EstatusAuditaNET = (CLS_SolicitudInfo02.Estatus)Enum.Parse(typeof(CLS_SolicitudInfo02.Estatus), Row["EstatusAuditaNET"].ToString());
                        SolicitudInfo.DescEstatusAuditaNET = Enum.GetName(typeof(CLS_SolicitudInfo02.Estatus), SolicitudInfo.EstatusAuditaNET);
                        if (SolicitudInfo.EstatusAuditaNET == CLS_SolicitudInfo02.Estatus.EsperaDescarga)
                            if (Row["PrioridadEnCola"] != DBNull.Value)
                                SolicitudInfo.DescEstatusAuditaNET += String.Format("[{0}]", Row["PrioridadEnCola"].ToString());

                    }
                    if (Row["PrioridadEnCola"] != DBNull.Value)
                        SolicitudInfo.PrioridadEnCola = Int32.Parse(Row["PrioridadEnCola"].ToString());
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
                        SolicitudInfo.NumeroCFDIs = Int32.Parse(Row["NumeroCFDIs"].ToString());
                    if (Row["VerReporte"] != DBNull.Value)
                        SolicitudInfo.VerReporte = Convert.ToBoolean(Row["VerReporte"]);
                    return SolicitudInfo;
                }
                else
                    throw new Exception("No se recibio renglon para iniciar objecto");
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObjects: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns every request whose status is any of the given codes, mapped through
        /// GetEntityObject. The result is an empty list, never null, when nothing matches.
        /// </summary>
        public List<CLS_SolicitudInfo> GetEntityObjectByEstatus(Int32[] Estatus)
        {
            try
            {
                //SE REALIZO EL CAMBIO TODOS LOS QUERY DEL MODULO OBTENIAN EL ENCABEZADO DE LA TABLA AL INICIALIZAR, LO REALIZAN EN ESTA FUNCION TODAS LAS QUERYS
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    List<CLS_SolicitudInfo> lstSolicitudInfo = new List<CLS_SolicitudInfo>();
                    String ConsultaSQL = String.Format("SELECT * FROM {0} WHERE NUM_DOC>0 ", HeaderTableName);
                    String dtWhereSQL = String.Empty;
                    // Builds an OR chain, with the OR word added from the second code on. For
                    // example, [3, 11] produces " EstatusAuditaNET=3  OR EstatusAuditaNET=11 ", so
                    // the full query ends "NUM_DOC>0 AND ( EstatusAuditaNET=3 ... )". A null array
                    // makes this foreach throw, and the catch wraps the error.
                    foreach (int iEstatus in Estatus)
                        dtWhereSQL += String.Format(" {2} {0}={1} ", "EstatusAuditaNET", iEstatus, (String.IsNullOrEmpty(dtWhereSQL) ? String.Empty : "OR"));
                    // An empty array leaves the chain empty, so no status filter is added and
                    // every row with NUM_DOC>0 comes back.
                    if (!string.IsNullOrEmpty(dtWhereSQL))
                        ConsultaSQL += String.Format("AND ({0})", dtWhereSQL);
                    DataTable dtSolicitudInfo = SqlHelper.ExecuteDatatable(ConsultaSQL, ConnectionString);
                    if (dtSolicitudInfo != null)
                    {
                        foreach (DataRow Registro in dtSolicitudInfo.Rows)
                        {
                            lstSolicitudInfo.Add(GetEntityObject(Registro));
                        }
                    }
                    return lstSolicitudInfo;
                }
                else
                    throw new Exception(String.Format("No encontré la tabla de encabezado del book [{0}].", CLS_Solicitud_DAL.BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObjectByEstatus: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Same query as GetEntityObjectByEstatus, with each row mapped through GetEntityObject02,
        /// so the results carry the display group and colour.
        /// </summary>
        public List<CLS_SolicitudInfo02> GetEntityObjectByEstatus02(Int32[] Estatus)
        {
            try
            {
                //SE REALIZO EL CAMBIO TODOS LOS QUERY DEL MODULO OBTENIAN EL ENCABEZADO DE LA TABLA AL INICIALIZAR, LO REALIZAN EN ESTA FUNCION TODAS LAS QUERYS
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    List<CLS_SolicitudInfo02> lstSolicitudInfo = new List<CLS_SolicitudInfo02>();
                    String ConsultaSQL = String.Format("SELECT * FROM {0} WHERE NUM_DOC>0 ", HeaderTableName);
                    String dtWhereSQL = String.Empty;
                    foreach (int iEstatus in Estatus)
                        dtWhereSQL += String.Format(" {2} {0}={1} ", "EstatusAuditaNET", iEstatus, (String.IsNullOrEmpty(dtWhereSQL) ? String.Empty : "OR"));
                    if (!string.IsNullOrEmpty(dtWhereSQL))
                        ConsultaSQL += String.Format("AND ({0})", dtWhereSQL);
                    DataTable dtSolicitudInfo = SqlHelper.ExecuteDatatable(ConsultaSQL, ConnectionString);
                    if (dtSolicitudInfo != null)
                    {
                        foreach (DataRow Registro in dtSolicitudInfo.Rows)
                        {
                            lstSolicitudInfo.Add(GetEntityObject02(Registro));
                        }
                    }
                    return lstSolicitudInfo;
                }
                else
                    throw new Exception(String.Format("No encontré la tabla de encabezado del book [{0}].", CLS_Solicitud_DAL.BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObjectByEstatus: {0}", ex.Message));
            }
        }       

        /// <summary>
        /// Returns the requests whose FechaSolicitud lies between the two values, with both ends
        /// included because the conditions use &gt;= and &lt;=. Seconds are kept, so an end value
        /// at midnight excludes the rest of that day.
        /// </summary>
        public List<CLS_SolicitudInfo> GetEntityObjectByRank(DateTime _start, DateTime _end)
        {
            try
            {
                //SE REALIZO EL CAMBIO TODOS LOS QUERY DEL MODULO OBTENIAN EL ENCABEZADO DE LA TABLA AL INICIALIZAR, LO REALIZAN EN ESTA FUNCION TODAS LAS QUERYS
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    List<CLS_SolicitudInfo> lstSolicitudInfo = new List<CLS_SolicitudInfo>();
                    DataTable dtSolicitudInfo = SqlHelper.ExecuteDatatable(String.Format(@"SELECT * FROM {0} WHERE NUM_DOC>0 AND {1}>='{2}' AND {1}<='{3}'", HeaderTableName, "FechaSolicitud", _start.ToString("yyyy-MM-dd HH:mm:ss"), _end.ToString("yyyy-MM-dd HH:mm:ss")), ConnectionString);
                    if (dtSolicitudInfo != null)
                    {
                        foreach (DataRow Registro in dtSolicitudInfo.Rows)
                        {
                            lstSolicitudInfo.Add(GetEntityObject(Registro));
                        }
                    }
                    return lstSolicitudInfo;
                }
                else
                    throw new Exception(String.Format("No encontré la tabla de encabezado del book [{0}].", CLS_Solicitud_DAL.BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObjectByEstatus: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Moves a request to the end of the download queue, stores its status in the same
        /// statement and returns the position it received. It uses the cached HeaderTableName
        /// without refreshing it.
        /// </summary>
        public int SetPriority(CLS_SolicitudInfo _SolicitudInfo)
        {
            try
            {
                // The new position is one more than the largest PrioridadEnCola in the whole
                // table, whatever status those rows have: if the highest is 4, the request gets 5
                // and 5 is returned. When every stored priority is NULL, MAX gives NULL, the
                // column becomes NULL and the method returns 0. The CATCH block rolls back and
                // raises nothing, so a failing batch does not throw here.
                DataTable dtPriority =
                    SqlHelper.ExecuteDatatable(
                    String.Empty +
                            String.Format("BEGIN TRY {0}", "\n") +
                            String.Format("  BEGIN TRANSACTION {0}", "\n") +
                            String.Format("      UPDATE {0} SET {1}=(SELECT MAX({1})+1 FROM {0}), {2}={3} WHERE NUM_DOC={4} {5}", HeaderTableName, "PrioridadEnCola", "EstatusAuditaNET", (int)_SolicitudInfo.EstatusAuditaNET, _SolicitudInfo.Id, "\n") +
                            String.Format("      SELECT {1} FROM {0} WHERE NUM_DOC={2} {3}", HeaderTableName, "PrioridadEnCola", _SolicitudInfo.Id, "\n") +
                            String.Format("  COMMIT TRANSACTION {0}", "\n") +
                            String.Format("END TRY {0}", "\n") +
                            String.Format("BEGIN CATCH {0}", "\n") +
                            String.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n") +
                            String.Format("END CATCH {0}", "\n"),
                    ConnectionString);
                // A missing result set, no row or a NULL value all give 0. Callers cannot tell
                // these cases apart from a real position of 0.
                if (dtPriority == null)
                    return 0;
                else if (dtPriority.Rows.Count == 0)
                    return 0;
                else
                    return (dtPriority.Rows[0][0] == DBNull.Value ? 0 : Convert.ToInt32(dtPriority.Rows[0][0]));

            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("UpdateAllPriority: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Takes a request out of the queue; the steps are described in the comment below. It
        /// relies on the cached HeaderTableName. If Num_Doc does not exist, the subquery yields
        /// NULL, the comparison matches no rows and nothing changes. Errors are rolled back inside
        /// the batch and not raised.
        /// </summary>
        public void RemovePriority(int Num_Doc)
        {
            try
            {
                // Every request in status 10 or 17 queued behind the removed request moves up one
                // place, then the removed request drops to priority 0. Example: with queued priorities 1, 2 and 3 and the
                // request at 1 removed, the others become 1 and 2. Both updates share one
                // transaction, so the queue is never left half shifted.
                SqlHelper.ExecuteNonQuery(
                    String.Empty +
                            String.Format("BEGIN TRY {0}", "\n") +
                            String.Format("  BEGIN TRANSACTION {0}", "\n") +
                            String.Format("      UPDATE {0} SET {1}={1}-1 WHERE ({2} = {3} OR {2} = {4}) AND {1} > (SELECT {1} FROM {0} WHERE NUM_DOC={5}) {6}", HeaderTableName, "PrioridadEnCola", "EstatusAuditaNET", 10, 17, Num_Doc, "\n") +
                            String.Format("      UPDATE {0} SET {1}=0 WHERE NUM_DOC={2} {3}", HeaderTableName, "PrioridadEnCola", Num_Doc, "\n") +
                            String.Format("  COMMIT TRANSACTION {0}", "\n") +
                            String.Format("END TRY {0}", "\n") +
                            String.Format("BEGIN CATCH {0}", "\n") +
                            String.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n") +
                            String.Format("END CATCH {0}", "\n"),
                    ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("RemovePriority: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns, for one request, a table with one row per entry in the SAT log book, with
        /// master-data columns attached when they exist. The request's Id selects the rows; the
        /// cached HeaderTableName names the request table.
        /// </summary>
        public DataTable GetResultBySolicitud(CLS_SolicitudInfo WSSolicitudInfo)
        {
            try
            {
                //Obtengo el nombre de la tabla encabezado del book gBitacoraSAT
                String gBitacoraSAT = MaestraDAL.GetHeaderTableName(String.Format("{0}SAT", "gBitacora"));
                // The log book's physical table comes from the master data, while the master table
                // name gMaestraSAT is written directly into the join.
                if (String.IsNullOrEmpty(gBitacoraSAT))
                    throw new Exception("No existe el book  gBitacoraSAT");
  
                // The result columns are renamed for display. UUID takes the master UUID, or else
                // the first 36 characters of the log's file name, which is the length of a UUID in
                // text form. Descargado is always 1. Importado is 1 only when the log message is
                // exactly 'OK'. Resultado is the raw message. The left join keeps log rows that
                // have no master row, and their master columns come back NULL.
                DataTable dtResultado = 
                    SqlHelper.ExecuteDatatable(
                        String.Empty +
                            String.Format("SELECT ISNULL(M.{0},SUBSTRING(B.{28},1,36)) as [{1}],M.{2} as [{3}],M.{4} as [{5}],M.{6} as [{7}],M.{8} as [{9}],M.{10} as [{11}],M.{12} as [{13}],M.{14} as [{15}],M.{16} as [{17}],M.{18} as [{19}],M.{20} as [{21}],{22} as [{23}],{24} as [{25}],B.{26} as [{27}] ", "UUIDSAT", "UUID", "RFCEmisorSAT", "RFCEmisor", "RazonSocialEmisorSAT", "RazonSocialEmisor", "RFCReceptorSAT", "RFCReceptor", "RazonSocialReceptorSAT", "RazonSocialReceptor", "FechaFacturacionSAT", "FechaEmision", "FechaTimbradoSAT", "FechaTimbrado", "TotalSAT", "Total", "OrigenSAT", "Origen", "TipoComprobanteSAT", "TipoComprobante", "CanceladoSAT", "Estado", 1, "Descargado", String.Format("case when B.{0} = 'OK' then 1 else 0 end ", "MessageSAT"), "Importado", "MessageSAT", "Resultado", "FileNameSAT") +
                            String.Format("FROM {0} S INNER JOIN {1} B ON S.{3} = {4} LEFT OUTER JOIN {2} M ON B.{5} = M.{6} ", HeaderTableName, gBitacoraSAT, "gMaestraSAT", "NUM_DOC", "SolicitudIdSAT", "IdgMaestraSAT", "Num_doc") +
                            String.Format("WHERE S.NUM_DOC={0}", WSSolicitudInfo.Id), ConnectionString);
                // The table is returned as the helper gives it, with no check for null or for an
                // empty result.
                return dtResultado;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetResultBySolicitud: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Looks for an existing request with the same parameters and returns its document number,
        /// or 0 when there is none. Only statuses 1, 3, 11, 19 and 29 count as existing. It relies
        /// on the cached HeaderTableName.
        /// </summary>
        public int SolicitudExist(CLS_SolicitudInfo SolicitudInfo)
        {
            try
            {
                //Preparo la consulta para llenar el dataset
                String sConsultaSQL = String.Format("SELECT NUM_DOC FROM {0} WHERE NUM_DOC>0", HeaderTableName);

                //Verifico que solicitudes son las que deseo traer como existentes, las finalizadas o las que van en proceso en el servicio de los SAT
                String dtWhereSQLEstatus = String.Empty;
                // The five status tests are wrapped in one pair of parentheses, so the OR chain
                // stays apart from the AND filters added after it.
                dtWhereSQLEstatus += String.Format(" AND ({0}={1}", "EstatusAuditaNET", 3);
                dtWhereSQLEstatus += String.Format(" OR {0}={1}", "EstatusAuditaNET", 11);
                dtWhereSQLEstatus += String.Format(" OR {0}={1}", "EstatusAuditaNET", 1);
                dtWhereSQLEstatus += String.Format(" OR {0}={1}", "EstatusAuditaNET", 19);
                dtWhereSQLEstatus += String.Format(" OR {0}={1})", "EstatusAuditaNET", 29);

                // Empty or null RFCs add no filter, so they match any value in that column instead
                // of only empty ones. The same applies to TipoSolicitud and RFCSolicitante below.
                if (!String.IsNullOrEmpty(SolicitudInfo.RFCEmisor))
                    dtWhereSQLEstatus += String.Format(" AND {0}='{1}' ", "RFCEmisor", EscaparTexto(SolicitudInfo.RFCEmisor));

                if (!String.IsNullOrEmpty(SolicitudInfo.RFCReceptor))
                    dtWhereSQLEstatus += String.Format(" AND {0}='{1}' ", "RFCReceptor", EscaparTexto(SolicitudInfo.RFCReceptor));

                //Filtro por fechas
                dtWhereSQLEstatus += String.Format(" AND {0}='{1}'", "FechaInicial", SolicitudInfo.FechaInicial.ToString("yyyy-MM-dd 00:00:00"));
                // Both dates are compared for equality, not as a range. The start is moved to
                // 00:00:00 and the end to 23:59:59 of their days, so a stored row matches only if
                // it holds exactly those times.
                dtWhereSQLEstatus += String.Format(" AND {0}='{1}'", "FechaFinal", SolicitudInfo.FechaFinal.ToString("yyyy-MM-dd 23:59:59"));

                //Verifico los metadatos
                if ( !String.IsNullOrEmpty(SolicitudInfo.TipoSolicitud) )
                    dtWhereSQLEstatus += String.Format(" AND {0}='{1}'", "TipoSolicitud", EscaparTexto(SolicitudInfo.TipoSolicitud));

                if (!String.IsNullOrEmpty(SolicitudInfo.RFCSolicitante))
                    dtWhereSQLEstatus += String.Format(" AND {0}='{1}'", "RFCSolicitante", EscaparTexto(SolicitudInfo.RFCSolicitante));

                // The status clause above is always appended, so this string is never empty and
                // the check always passes.
                if (!String.IsNullOrEmpty(dtWhereSQLEstatus))
                    sConsultaSQL += dtWhereSQLEstatus;

                //Lleno la informacion
                DataTable dtResultado = SqlHelper.ExecuteDatatable(sConsultaSQL, ConnectionString);
                // When several rows match, only the first one returned is used, and the query sets
                // no order.
                if (dtResultado != null && dtResultado.Rows.Count > 0)
                    return Convert.ToInt32(dtResultado.Rows[0]["NUM_DOC"].ToString());
                else
                    return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("SolicitudExist: {0}", ex.Message));
            }
        }

        #endregion

        #region Obtener Bases de datos con AuditaNET
        /// <summary>
        /// Metodo que obtiene los proyectos de DBMINETRA permitidos al usuario actual
        /// </summary>
        /// <returns> DataTable </returns>
        public DataTable getAllUserDBMINETRA() {
            try
            {
                // CodeBase is a file URI. Path.GetDirectoryName turns it into text that starts
                // with "file:\", and removing that prefix leaves a local folder path. This folder
                // is where the configuration file is looked for.
                String appPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName().CodeBase).Replace(@"file:\", "");
                if (File.Exists(Path.Combine(appPath, @"MinetraCorp.sys")))
                {
                    //Leo la configuracion
                    CONFIG_CORP = new CLS_ConfigCorp("MinetraCorp", appPath);
                    // Reading stores the corporate settings in the global CONFIG_CORP, which
                    // replaces the object for every other user of that global. The connection used
                    // below comes from it.
                    CONFIG_CORP.Read();

                    StringBuilder sb = new StringBuilder();

                    // The current user's initials, with quotes doubled, become the variable that
                    // every permission lookup in the batch filters on.
                    sb.AppendLine("DECLARE @USUARIO NVARCHAR(50); SET @USUARIO='" + EscaparTexto(gUsuario.Iniciales) + "';");
                    sb.AppendLine("SELECT PROJECTKEY AS PROJECTID INTO #UP FROM DBPROJECTPERMIT WHERE INICIALES=@USUARIO AND PERMIT=1");
                    sb.AppendLine("SELECT GROUP_NAME INTO #USERGROUPS FROM DBREL_GROUP_USER WHERE INICPW=@USUARIO");
                    sb.AppendLine("SELECT PROJECT_CODE AS PROJECTID INTO #GP FROM DBPROJECT_PERMIT_GROUPS INNER JOIN #USERGROUPS ON PERMIT=1 AND GROUP_CODE=GROUP_NAME");
                    // UNION removes duplicates, so a project allowed both directly and through a
                    // group appears once.
                    sb.AppendLine("SELECT PROJECTID INTO #P FROM #UP UNION SELECT PROJECTID FROM #GP");
                    // The temporary table's column takes the tempdb collation, and COLLATE
                    // DATABASE_DEFAULT lets it be compared with DBPROJECTS without a collation
                    // conflict error.
                    sb.AppendLine("SELECT DBPROJECTS.PROJECTNAME, DBPROJECTS.PROJECTID  INTO #PROJECTS FROM #P INNER JOIN DBPROJECTS ON #P.PROJECTID COLLATE DATABASE_DEFAULT=DBPROJECTS.PROJECTKEY");
                    sb.AppendLine("SELECT * FROM #PROJECTS");
                    sb.AppendLine("DROP TABLE #UP");
                    sb.AppendLine("DROP TABLE #USERGROUPS");
                    sb.AppendLine("DROP TABLE #GP");
                    sb.AppendLine("DROP TABLE #P");
                    sb.AppendLine("DROP TABLE #PROJECTS");

                    return SqlHelper.ExecuteDatatable(sb.ToString(), LORVAVEX.EVRERA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, 999);
                }
                else
                {
                    throw new Exception("No se encontro el archivo MinetraCorp.sys");
                }
            }
            catch (Exception)
            {
                // Every failure, including the missing configuration file, ends with this one
                // message, and the original detail is dropped.
                throw new Exception("No se obtuvo registros de DBMINETRA");
            }
        }
        #endregion

        #region Obtener Project Id Validando el producto AuditaNET
        /// <summary>
        /// Returns the numeric ids of the projects the given user may open that are also registered
        /// for the AuditaNET product. The list is empty when there are none. The method reloads the
        /// global CONFIG_CORP as a side effect.
        /// </summary>
        public static List<int> GetProjectsIdPermitByUserInitials(String UserInitials)
        {
            try         
            {
                // The configuration is read from the application base folder, not from the
                // assembly folder that getAllUserDBMINETRA uses.
                if (!File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, @"MinetraCorp.sys")))
                    throw new Exception(); 
                
                // The schema is loaded before Read here, while getAllUserDBMINETRA only calls
                // Read.
                CONFIG_CORP = new CLS_ConfigCorp("MinetraCorp", AppDomain.CurrentDomain.BaseDirectory);
                CONFIG_CORP.LoadXMLSchema();
                CONFIG_CORP.Read();

                StringBuilder sb = new StringBuilder();

                List<int> lstBases = new List<int>();

                // Same permission union as getAllUserDBMINETRA, further limited to projects
                // registered for the 'AuditaNET' product.
                sb.AppendLine("DECLARE @USUARIO NVARCHAR(50); SET @USUARIO='" + EscaparTexto(UserInitials) + "';");
                sb.AppendLine("SELECT PROJECTKEY AS PROJECTID INTO #UP FROM DBPROJECTPERMIT WHERE INICIALES=@USUARIO AND PERMIT=1");
                sb.AppendLine("SELECT GROUP_NAME INTO #USERGROUPS FROM DBREL_GROUP_USER WHERE INICPW=@USUARIO");
                sb.AppendLine("SELECT PROJECT_CODE AS PROJECTID INTO #GP FROM DBPROJECT_PERMIT_GROUPS INNER JOIN #USERGROUPS ON PERMIT=1 AND GROUP_CODE=GROUP_NAME");
                sb.AppendLine("SELECT PROJECTID INTO #P FROM #UP UNION SELECT PROJECTID FROM #GP");
                sb.AppendLine("SELECT DBPROJECTS.PROJECTNAME, DBPROJECTS.PROJECTID INTO #PROJECTS FROM #P INNER JOIN DBPROJECTS ON #P.PROJECTID COLLATE DATABASE_DEFAULT=DBPROJECTS.PROJECTKEY");
                // Only this final SELECT gives the projects back; the temporary tables are dropped
                // after it.
                sb.AppendLine("SELECT PRO.PROJECTNAME, PRO.PROJECTID FROM ProductoSatelite P inner join #PROJECTS PRO on P.PROJECT_ID = PRO.PROJECTID WHERE Name = 'AuditaNET'");
                sb.AppendLine("DROP TABLE #UP");
                sb.AppendLine("DROP TABLE #USERGROUPS");
                sb.AppendLine("DROP TABLE #GP");
                sb.AppendLine("DROP TABLE #P");
                sb.AppendLine("DROP TABLE #PROJECTS");

                DataTable dtgetbases = SqlHelper.ExecuteDatatable(sb.ToString(), LORVAVEX.EVRERA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, 999);
                if (dtgetbases != null && dtgetbases.Rows.Count > 0)
                {
                    foreach (DataRow dr in dtgetbases.Rows)
                    {
                        // Convert.ToInt32 on each PROJECTID column. A DBNull value there would
                        // throw and end the whole call.
                        lstBases.Add(Convert.ToInt32(dr["PROJECTID"]));
                    }
                }
                return lstBases;
            }
            catch (Exception ex)
            {
                // When the configuration file is missing, the bare Exception carries the
                // framework's default message, so the caller sees that text after this prefix.
                throw new Exception("GetProjectsPermitByUserInitials: " + ex.Message);
            }

        }

        /// <summary>
        /// Builds the eBook database connection string for a project from its decrypted DBPROJECTS
        /// row, and returns an empty string when the id is not found. It reloads the global
        /// CONFIG_CORP first.
        /// </summary>
        public static String getProject(int projectID)
        {
            try
            {
                if (!File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, @"MinetraCorp.sys")))
                    throw new Exception(); 
                
                CONFIG_CORP = new CLS_ConfigCorp("MinetraCorp", AppDomain.CurrentDomain.BaseDirectory);
                CONFIG_CORP.LoadXMLSchema();
                CONFIG_CORP.Read();

                string connection = String.Empty;

                DataTable dtgetbases = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM DBPROJECTS WHERE PROJECTID={0}", projectID), LORVAVEX.EVRERA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, 999);
                if (dtgetbases != null && dtgetbases.Rows.Count > 0)
                {
                    LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project project = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                    CLS_ProjectInfo projectInf = project.GetEntityObjectDecrypt(dtgetbases.Rows[0]);
                    // Server, user, password and database come from the decrypted project object;
                    // the raw row is not read directly.
                    connection = SqlHelper.BuildSQLConnectionString(projectInf.EbookServer, projectInf.EbookUser, projectInf.EbookPassword, projectInf.EbookDatabase);
                }
                return connection;
                
            }
            catch (Exception ex)
            {
                // Formatting the exception itself puts its full ToString, including type and stack
                // trace, into the new message, not only ex.Message.
                throw new Exception(String.Format("getProject: {0}", ex));
            }
        }

        /// <summary>
        /// The project's password database connection string (the SAT web-service metadata window xANC720010 sets
        /// it before the PHP download), built as getProject builds the eBook one. Empty when the project id is not found.
        /// </summary>
        public static String getProjectPass(int projectID)
        {
            try
            {
                if (!File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, @"MinetraCorp.sys")))
                    throw new Exception();

                CONFIG_CORP = new CLS_ConfigCorp("MinetraCorp", AppDomain.CurrentDomain.BaseDirectory);
                CONFIG_CORP.LoadXMLSchema();
                CONFIG_CORP.Read();

                // GetProjectInfoById reads the global CONFIG_CORP, so it must come after the three
                // configuration calls above.
                CLS_ProjectInfo projectInf = GetProjectInfoById(projectID);
                return projectInf == null ? String.Empty : SqlHelper.BuildSQLConnectionString(projectInf.PasswordServer, projectInf.PasswordUser, projectInf.PasswordPassword, projectInf.PasswordDatabase);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("getProjectPass: {0}", ex));
            }
        }

        /// <summary>
        /// Returns the decrypted project for an id, or null when DBPROJECTS has no such row. It
        /// does not load the configuration itself, so CONFIG_CORP must already hold a read
        /// configuration, as getProjectPass arranges.
        /// </summary>
        public static CLS_ProjectInfo GetProjectInfoById(int projectID)
        {
            try
            {
             
                DataTable dtgetbases = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM DBPROJECTS WHERE PROJECTID={0}", projectID), LORVAVEX.EVRERA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, 999);
                if (dtgetbases != null && dtgetbases.Rows.Count > 0)
                {
                    LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project project = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                    return project.GetEntityObjectDecrypt(dtgetbases.Rows[0]);
                }
                return null;
                
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("getProject: {0}", ex));
            }
        }



        #endregion

        #region Versiones MultiBaseDatos

        /// <summary>
        /// Returns the requests made in one calendar month and year from the given database. It
        /// returns null when the header name is empty, and an empty list when no rows match.
        /// </summary>
        public List<CLS_SolicitudInfo> getSolicitudMultiEmpresa(int anio, int numbermonth, string builderConneccion)
        {
            try
            {
                List<CLS_SolicitudInfo> lstSolicitudInfo = new List<CLS_SolicitudInfo>();
   
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // The header name comes from the instance's own database, while the rows come
                    // from builderConneccion. The year and month are quoted, and SQL Server
                    // converts them implicitly when comparing with YEAR and MONTH.
                    DataTable dtSolicitudInfo = SqlHelper.ExecuteDatatable(String.Format("select *  from {0} where NUM_DOC>0 AND YEAR(FechaSolicitud)='{1}' AND MONTH(FechaSolicitud)='{2}'", HeaderTableName, anio, numbermonth), builderConneccion, 999);
                    foreach (DataRow Registro in dtSolicitudInfo.Rows)
                    {
                        lstSolicitudInfo.Add(GetEntityObject(Registro));
                    }
                    return lstSolicitudInfo;
                }
                return null;
            }
            catch (Exception ex) {
                // This uses the Exception(string, Exception) constructor, so the original error
                // stays as InnerException and the message is the literal first argument.
                throw new Exception("Estatus:{0}", ex);
            }
        }
        /// <summary>
        /// Returns the requests sharing one IdSolicitudUsuario in another database. Both the header
        /// lookup and the query use builderConneccion. It returns null when no header name is
        /// found.
        /// </summary>
        public List<CLS_SolicitudInfo> getSolicitudMultiEmpresabyID(string idGenerico, string builderConneccion)
        {
            try
            {
                 CLS_MAESTRA MaestraDAL_ = new CLS_MAESTRA();
                 MaestraDAL_.ConnectionString = builderConneccion;
                 // A temporary helper is bound to the other database, but the result overwrites
                 // the instance's cached HeaderTableName, which the methods that only read it will
                 // later use.
                 HeaderTableName = MaestraDAL_.GetHeaderTableName(BookName);
                 List<CLS_SolicitudInfo> lstSolicitudInfo = new List<CLS_SolicitudInfo>();
                 if (!string.IsNullOrEmpty(HeaderTableName))
                 {
                     DataTable dtSolicitudInfo = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where NUM_DOC>0 AND IdSolicitudUsuario='{1}'", HeaderTableName, EscaparTexto(idGenerico)), builderConneccion, 999);
                     foreach (DataRow Registro in dtSolicitudInfo.Rows)
                     {
                         lstSolicitudInfo.Add(GetEntityObject(Registro));
                     }
                     return lstSolicitudInfo;
                 }
                 return null;
            }
            catch (Exception ex)
            {
                throw new Exception("getSolicitudUsuario:{0}", ex);
            }
        }

        /// <summary>
        /// Same lookup by IdSolicitudUsuario as getSolicitudMultiEmpresabyID, but against the
        /// instance's own database.
        /// </summary>
        public List<CLS_SolicitudInfo> getSolicitudUsuario(string idGenerico)
        {
            try
            {
                //SE REALIZO EL CAMBIO TODOS LOS QUERY DEL MODULO OBTENIAN EL ENCABEZADO DE LA TABLA AL INICIALIZAR, LO REALIZAN EN ESTA FUNCION TODAS LAS QUERYS
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);

                List<CLS_SolicitudInfo> lstSolicitudInfo = new List<CLS_SolicitudInfo>();
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    DataTable dtSolicitudInfo = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where NUM_DOC>0 AND IdSolicitudUsuario='{1}'", HeaderTableName, EscaparTexto(idGenerico)), ConnectionString, 999);
                    foreach (DataRow Registro in dtSolicitudInfo.Rows)
                    {
                        lstSolicitudInfo.Add(GetEntityObject(Registro));
                    }
                    return lstSolicitudInfo;
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception("getSolicitudUsuario:{0}",ex);
            }
        }
        
        /// <summary>
        /// Resolves a generic identifier to a single request and returns the first row or null.
        /// </summary>
        public CLS_SolicitudInfo getSolicitudInfobyID(string idGenerico)
        {
            try
            {
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
     
                DataTable dtResultado;
                StringBuilder sqlquery = new StringBuilder();
                // The batch runs one of two selects on the server. If any positive-document row
                // has this IdSolicitud, those rows come back; only when none does is the same text
                // tried against IdSolicitudUsuario. So an IdSolicitud match always wins.
                sqlquery.AppendLine("if(select count(NUM_DOC) from "+HeaderTableName+" where NUM_DOC>0 AND IdSolicitud='" + EscaparTexto(idGenerico) + "')>0");
                sqlquery.AppendLine("begin");
                sqlquery.AppendLine("select * from " + HeaderTableName + " where NUM_DOC>0 AND IdSolicitud='" + EscaparTexto(idGenerico) + "'");
                sqlquery.AppendLine("end");
                sqlquery.AppendLine("else");
                sqlquery.AppendLine("begin");
                sqlquery.AppendLine("select * from " + HeaderTableName + " where NUM_DOC>0 AND IdSolicitudUsuario='" + EscaparTexto(idGenerico) + "'");
                sqlquery.AppendLine("end");
                dtResultado = SqlHelper.ExecuteDatatable(sqlquery.ToString(), ConnectionString);
                if (dtResultado != null && dtResultado.Rows.Count > 0)
                    return GetEntityObject(dtResultado.Rows[0]);
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception("getSolicitudInfobyID: " + ex.Message);
            }
        }

        /// <summary>
        /// Same two-step lookup as getSolicitudInfobyID, against the database in BuildConnection.
        /// </summary>
        public CLS_SolicitudInfo getSolicitudInfobyIDandProject(string idGenerico, string BuildConnection)
        {
         
            try
            {
           
                // The instance's MaestraDAL is replaced for good, not just for this call. Every
                // later header lookup on this instance reads from BuildConnection, while
                // ConnectionString still points at the original database.
                MaestraDAL = new CLS_MAESTRA();
                MaestraDAL.ConnectionString = BuildConnection;
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);

                DataTable dtResultado;
                StringBuilder sqlquery = new StringBuilder();
                sqlquery.AppendLine("if(select count(NUM_DOC) from " + HeaderTableName + " where NUM_DOC>0 AND IdSolicitud='" + EscaparTexto(idGenerico) + "')>0");
                sqlquery.AppendLine("begin");
                sqlquery.AppendLine("select * from " + HeaderTableName + " where NUM_DOC>0 AND IdSolicitud='" + EscaparTexto(idGenerico) + "'");
                sqlquery.AppendLine("end");
                sqlquery.AppendLine("else");
                sqlquery.AppendLine("begin");
                sqlquery.AppendLine("select * from " + HeaderTableName + " where NUM_DOC>0 AND IdSolicitudUsuario='" + EscaparTexto(idGenerico) + "'");
                sqlquery.AppendLine("end");
                dtResultado = SqlHelper.ExecuteDatatable(sqlquery.ToString(), BuildConnection);
                if (dtResultado != null && dtResultado.Rows.Count > 0)
                    return GetEntityObject(dtResultado.Rows[0]);
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception("getSolicitudInfobyID: " + ex.Message);
            }
        }

        

        /// <summary>
        /// Returns 1 when the project has no AuditaNET row in ProductoSatelite and 0 when it has
        /// one. It uses the global CONFIG_CORP connection, so the configuration must already be
        /// read.
        /// </summary>
        public int verificarAuditaNet(int projectID)
        {
            try
            {
                DataTable dtgetProductosAudita = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM ProductoSatelite where PROJECT_ID='{0}' AND NAME='AuditaNET'",projectID), LORVAVEX.EVRERA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, 999);
                // The table is assumed non-null here; if the helper returned null, the
                // NullReferenceException would come out as "verificarAuditaNet: ...".
                if (dtgetProductosAudita.Rows.Count == 0)          
                {
                    valor = 1;
                }
                else
                {
                    valor = 0;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("verificarAuditaNet: " + ex.Message);
            }

            return valor;
        }

        #endregion

        #region Eventos Historicos


        /// <summary>
        /// Summarises each request by day into a status word for the given date window, reading
        /// from builderconnection but naming the table with the cached HeaderTableName. It returns
        /// null when the batch gives no rows.
        /// </summary>
        public DataTable getEstatus(DateTime fechainicio, DateTime fechafin, string builderconnection)
        {
            try
            {
                StringBuilder sqlquery = new StringBuilder();
                sqlquery.AppendLine("Declare @fechainicio as datetime, @fechafin as datetime");
                sqlquery.AppendLine("set @fechainicio='"+fechainicio.ToString("yyyy/MM/dd")+"'");
                // The end date is moved one day forward, so BETWEEN covers the whole last day. For
                // a window from day D to day E, rows from D at 00:00 through E+1 at 00:00 are
                // included, both ends inclusive.
                sqlquery.AppendLine("set @fechafin='" + fechafin.AddDays(1).ToString("yyyy/MM/dd") + "'");
                sqlquery.AppendLine("create table #estatus(EstatusAuditanet varchar(50),idsolicitud varchar(50),FechaInicial datetime,actions varchar(50))");
                // The CASE turns codes 4, 5, 6, 12, 13, 14, 18 and 21 into 'Error'. Every other
                // code, including 7, 10, 11, 19 and 29, which are not listed, falls to the else
                // and reads 'Procesando'.
                sqlquery.AppendLine("insert into #estatus (EstatusAuditanet,idsolicitud,FechaInicial,actions) select EstatusAuditaNET,IdSolicitud,FechaInicial, CASE");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=4 THEN 'Error'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=5 THEN 'Error'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=6 THEN 'Error'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=3 THEN 'Procesando'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=8 THEN 'Procesando'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=9 THEN 'Procesando'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=15 THEN 'Procesando'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=16 THEN 'Procesando'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=17 THEN 'Procesando'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=20 THEN 'Procesando'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=12 THEN 'Error'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=13THEN 'Error'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=14 THEN 'Error'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=18 THEN 'Error'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=21 THEN 'Error'");
                sqlquery.AppendLine("else 'Procesando'");
                sqlquery.AppendLine("END");
                sqlquery.AppendLine("from " + HeaderTableName + " where FechaInicial between @fechainicio and @fechafin");
                // When no row starts exactly at the window's first instant, a placeholder row
                // marked 'solicitud inexistente' is added. The next block does the same for the
                // shifted end instant, so both edges of the window appear in the ordered output.
                sqlquery.AppendLine("if (select COUNT(actions) from #estatus where FechaInicial=@fechainicio)=0");
                sqlquery.AppendLine("begin");
                sqlquery.AppendLine("insert into #estatus values(0,0,@fechainicio,'solicitud inexistente')");
                sqlquery.AppendLine("end");
                sqlquery.AppendLine("if (select COUNT(actions) from #estatus where FechaInicial=@fechafin)=0");
                sqlquery.AppendLine("begin");
                sqlquery.AppendLine("insert into #estatus values(0,0,@fechafin,'solicitud inexistente')");
                sqlquery.AppendLine("end");
                sqlquery.AppendLine(" SELECT * FROM #estatus order by FechaInicial asc");
                sqlquery.AppendLine("drop table #estatus");
                DataTable dtSolicitudInfo = SqlHelper.ExecuteDatatable(sqlquery.ToString(), builderconnection);
                // A table with no rows is reported as null, the same as a null table.
                if (dtSolicitudInfo != null && dtSolicitudInfo.Rows.Count > 0)
                {
                    return dtSolicitudInfo;
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("getEstatus: {0}", ex.Message));
            }
        }

        public DataTable getEstatusbyfechas(DateTime fechainicio, DateTime fechafin, string builderconnection)
        {
            try
            {                           
                // Same batch as getEstatus, but the header name is looked up on builderconnection
                // and kept in a local variable. The instance's cached HeaderTableName is left
                // untouched.
                CLS_MAESTRA MaestraDAL_ = new CLS_MAESTRA();
                MaestraDAL_.ConnectionString = builderconnection;
                //SE REALIZO EL CAMBIO TODOS LOS QUERY DEL MODULO OBTENIAN EL ENCABEZADO DE LA TABLA AL INICIALIZAR, LO REALIZAN EN ESTA FUNCION TODAS LAS QUERYS
                string HeaderTableName_ = MaestraDAL_.GetHeaderTableName(BookName);
                StringBuilder sqlquery = new StringBuilder();
                sqlquery.AppendLine("Declare @fechainicio as datetime, @fechafin as datetime");
                sqlquery.AppendLine("set @fechainicio='" + fechainicio.ToString("yyyy/MM/dd") + "'");
                sqlquery.AppendLine("set @fechafin='" + fechafin.AddDays(1).ToString("yyyy/MM/dd") + "'");
                sqlquery.AppendLine("create table #estatus(EstatusAuditanet varchar(50),idsolicitud varchar(50),FechaInicial datetime,actions varchar(50))");
                sqlquery.AppendLine("insert into #estatus (EstatusAuditanet,idsolicitud,FechaInicial,actions) select EstatusAuditaNET,IdSolicitud,FechaInicial, CASE");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=4 THEN 'Error'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=5 THEN 'Error'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=6 THEN 'Error'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=3 THEN 'Procesando'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=8 THEN 'Procesando'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=9 THEN 'Procesando'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=15 THEN 'Procesando'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=16 THEN 'Procesando'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=17 THEN 'Procesando'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=20 THEN 'Procesando'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=12 THEN 'Error'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=13THEN 'Error'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=14 THEN 'Error'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=18 THEN 'Error'");
                sqlquery.AppendLine("WHEN EstatusAuditaNET=21 THEN 'Error'");
                sqlquery.AppendLine("else 'Procesando'");
                sqlquery.AppendLine("END");
                sqlquery.AppendLine("from " + HeaderTableName_ + " where FechaInicial between @fechainicio and @fechafin");
                sqlquery.AppendLine("if (select COUNT(actions) from #estatus where FechaInicial=@fechainicio)=0");
                sqlquery.AppendLine("begin");
                sqlquery.AppendLine("insert into #estatus values(0,0,@fechainicio,'solicitud inexistente')");
                sqlquery.AppendLine("end");
                sqlquery.AppendLine("if (select COUNT(actions) from #estatus where FechaInicial=@fechafin)=0");
                sqlquery.AppendLine("begin");
                sqlquery.AppendLine("insert into #estatus values(0,0,@fechafin,'solicitud inexistente')");
                sqlquery.AppendLine("end");
                sqlquery.AppendLine(" SELECT * FROM #estatus order by FechaInicial asc");
                sqlquery.AppendLine("drop table #estatus");
                DataTable dtSolicitudInfo = SqlHelper.ExecuteDatatable(sqlquery.ToString(), builderconnection);
                if (dtSolicitudInfo != null && dtSolicitudInfo.Rows.Count > 0)
                {
                    return dtSolicitudInfo;
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("getEstatusbyfechas: {0}", ex.Message));
            }
        }

            #endregion

        #region Obtener Informacion de Solicitud
        /// <summary>
        /// Returns every request with a positive document number from the instance's database, or
        /// null when there are none.
        /// </summary>
        public List<CLS_SolicitudInfo> GetSolicitudInfo()
        {
            try
            {

                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);

                List<CLS_SolicitudInfo> lstSolInf = new List<CLS_SolicitudInfo>();

                DataTable dtresultado = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} where NUM_DOC>0", HeaderTableName), ConnectionString);

                // The table is assumed non-null here; a null one would throw and be rewrapped.
                if (dtresultado.Rows.Count > 0)
                {
                    foreach (DataRow fila in dtresultado.Rows)
                    {
                        lstSolInf.Add(GetEntityObject(fila));
                    }
                    return lstSolInf;
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception("GetSolicitudInfo: " + ex.Message);
            }
        }

        /// <summary>
        /// Obtiene solicitudes desde GEN-AUDITANET-SOLICITUD que tengan EstatusAuditaNET diferente a 29
        /// y que tengan un IdSolicitudUsuario y Padre validos los cuales permitiran ser utilizados en 
        /// el metodo ConsultaEstatusSAT del servicio de AuditaNET que utilizara este resultado para poder
        /// sincronizar las empresas que se encuentran en modo multi empresa
        /// </summary>
        /// <returns></returns>
        public List<CLS_SolicitudInfo> GetSolicitudes()
        {
            try
            {
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);

                List<CLS_SolicitudInfo> lstSolInf = new List<CLS_SolicitudInfo>();

                // This filter is the exact opposite of GetSolicitudesSinIdSolicitud only for rows
                // where both fields are filled or both are empty. A row with just one of
                // IdSolicitudUsuario and Padre set appears in neither list.
                DataTable dtresultado = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} where NUM_DOC>0 AND EstatusAuditaNET!=29 AND (IdSolicitudUsuario IS NOT NULL AND IdSolicitudUsuario != '') AND (Padre IS NOT NULL AND Padre != '')", HeaderTableName), ConnectionString);

                // Both branches return the list, so this method gives an empty list, not null,
                // when nothing matches, unlike its sibling queries.
                if (dtresultado.Rows.Count > 0)
                {
                    foreach (DataRow fila in dtresultado.Rows)
                    {
                        CLS_SolicitudInfo _SolicitudInfo = GetEntityObject(fila);
                        // Every request is tagged with the current configuration's project code. A
                        // code that is not numeric makes Convert.ToInt32 throw, which ends the
                        // whole call.
                        _SolicitudInfo.ProjectId = Convert.ToInt32(CONFIG.ProjectCode);
                        lstSolInf.Add(_SolicitudInfo);
                    }
                    return lstSolInf;
                }
                return lstSolInf;
            }
            catch (Exception ex)
            {
                throw new Exception("GetSolicitudInfo: " + ex.Message);
            }
        }

        /// <summary>
        /// Obtiene solicitudes desde GEN-AUDITANET-SOLICITUD que no tengan campo IdSolicitudUsuario
        /// ni campo Padre validos; cuando es multi empresa ya no se registraran las solicitudes
        /// automaticas de AuditaNET y quien registre las solicitudes se encargara de registrar
        /// su propio IdSolicitud y IdSolicitudusuario
        /// </summary>
        /// <returns></returns>
        public List<CLS_SolicitudInfo> GetSolicitudesSinIdSolicitud()
        {
            try
            {
                List<CLS_SolicitudInfo> lstSolInf = new List<CLS_SolicitudInfo>();

                //SE REALIZO EL CAMBIO TODOS LOS QUERY DEL MODULO OBTENIAN EL ENCABEZADO DE LA TABLA AL INICIALIZAR, LO REALIZAN EN ESTA FUNCION TODAS LAS QUERYS
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                // Unlike most siblings, an empty header name throws here instead of returning
                // null.
                if (String.IsNullOrEmpty(HeaderTableName))
                    throw new Exception("No se encontro el encabezado de la tabla");

                //Preparo la consulta para obtener esta info
                String sConsultaSQL = " SELECT * FROM " + HeaderTableName + " WHERE NUM_DOC > 0 AND (IdSolicitudUsuario IS NULL OR IdSolicitudUsuario = '') AND (Padre IS NULL OR Padre = '')" ; 

                //Obtengo el resultado
                DataTable dtresultado = SqlHelper.ExecuteDatatable(sConsultaSQL, ConnectionString);

                //Condiciono
                if (dtresultado != null && dtresultado.Rows.Count > 0)
                {
                    // Rows with NUM_DOC at or below zero are excluded, and the method returns
                    // null, not an empty list, when nothing matches.
                    foreach (DataRow fila in dtresultado.Rows)
                    {
                        lstSolInf.Add(GetEntityObject(fila));
                    }
                    return lstSolInf;
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception("GetSolicitudesSinIdSolicitud: " + ex.Message);
            }
        }

        /// <summary>
        /// Obtiene solicitudes de AuditaNET desde GEN-AUDITANET-SOLICITUD en la base indicada por
        /// la cadena de conexion y les asigna el projectid que fue ingresado, este metodo obtiene
        /// registros que no tengan EstatusAuditaNET = 29, lo cual quiere decir que todavia no son
        /// validos y que probablemente todavia faltan realizar un par de acciones en los WS de los
        /// satelites antes de que el resultado fuera correcto
        /// </summary>
        /// <param name="ProjectId"></param>
        /// <param name="ConnectionString"></param>
        /// <returns></returns>
        public List<CLS_SolicitudInfo> GetSolicitudesByProject(Int32 ProjectId, String ConnectionString)
        {
            try
            {
             
                // The parameter named ConnectionString hides the property, so both the header
                // lookup and the query use the caller's database. The header name it finds is
                // still stored in the instance field.
                CLS_MAESTRA MaestraDAL_ = new CLS_MAESTRA();
                MaestraDAL_.ConnectionString = ConnectionString;
                //SE REALIZO EL CAMBIO TODOS LOS QUERY DEL MODULO OBTENIAN EL ENCABEZADO DE LA TABLA AL INICIALIZAR, LO REALIZAN EN ESTA FUNCION TODAS LAS QUERYS
                HeaderTableName = MaestraDAL_.GetHeaderTableName(BookName);

                List<CLS_SolicitudInfo> lstSolInf = new List<CLS_SolicitudInfo>();

                StringBuilder sbQuerybyProject = new StringBuilder();
                sbQuerybyProject.AppendFormat("SELECT * FROM {0} where NUM_DOC>0 AND EstatusAuditaNET!=29", HeaderTableName);

                DataTable dtresultado = SqlHelper.ExecuteDatatable(sbQuerybyProject.ToString(), ConnectionString);

                if (dtresultado.Rows.Count > 0)
                {
                    foreach (DataRow fila in dtresultado.Rows)
                    {
                        CLS_SolicitudInfo _Solicitud = GetEntityObject(fila);
                        // The project id is copied from the argument; nothing in the row supplies
                        // it.
                        _Solicitud.ProjectId = ProjectId;
                        lstSolInf.Add(_Solicitud);
                    }
                    return lstSolInf;
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception("GetSolicitudInfo: " + ex.Message);
            }
        }

        /// <summary>
        /// Realiza una consulta a GEN-AUDITANET-SOLICITUD, para poder obtener un listado
        /// de los campos que cumplan con la condicion de pertenecer al mismo contribuyente
        /// </summary>
        /// <param name="IdSolicitudUsuario"></param>
        /// <returns></returns>
        public List<CLS_SolicitudInfo> GetSolicitudesSATByIdInterno(String IdSolicitudUsuario)
        {
            try
            {
                // Returns every positive-document request sharing the given IdSolicitudUsuario, or
                // null when none match.
                List<CLS_SolicitudInfo> lstSolInf = new List<CLS_SolicitudInfo>();

                //SE REALIZO EL CAMBIO TODOS LOS QUERY DEL MODULO OBTENIAN EL ENCABEZADO DE LA TABLA AL INICIALIZAR, LO REALIZAN EN ESTA FUNCION TODAS LAS QUERYS
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
               
                //Preparo el query y obtengo los registros
                DataTable dtresultado = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1} > 0 AND {2} = '{3}'", HeaderTableName, "NUM_DOC", "IdSolicitudUsuario", EscaparTexto(IdSolicitudUsuario)), ConnectionString);

                if (dtresultado != null && dtresultado.Rows.Count > 0)
                {
                    foreach (DataRow fila in dtresultado.Rows)
                    {
                        lstSolInf.Add(GetEntityObject(fila));
                    }
                    return lstSolInf;
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception("GetSolicitudesSATByIdInterno: " + ex.Message);
            }
        }

        /// <summary>
        /// Métodó que obtiene la cantidad de registros de GEN-AUDITANET-SOLICITUD cuyo campo
        /// NUM_DOC es mayor a cero, condiciono con la bandera NUM_DOC>0 ya que este campo es
        /// importante debido a que indica que es un movimiento valido en el libro al momento
        /// de actualizar solicitudes, este NUM_DOC pasa a 0 cuando la solicitud es modificada
        /// y pasa a valer el numero de documento si dicha solicitud si fue correcta.
        /// </summary>
        /// <param name="idSolicitudUsuario"></param>
        /// <returns></returns>
        public int GetCantidadIntentos(String idSolicitudUsuario)
        {
            try
            {
                // Uses the cached HeaderTableName and only checks that it is set. A name left by a
                // call against another database is used as it is.
                if (string.IsNullOrEmpty(HeaderTableName))
                    throw new Exception("No se obtuvo el Encabezado");

                int QuantityTries = 0;
                // The count is taken on the client by fetching the matching rows and reading
                // Rows.Count. QuantityTries is never changed, so no match gives 0.
                DataTable dtresultado = SqlHelper.ExecuteDatatable("SELECT * FROM " + HeaderTableName + " WHERE IdSolicitudUsuario = '" + EscaparTexto(idSolicitudUsuario) + "' and NUM_DOC > 0", ConnectionString);
                if (dtresultado != null && dtresultado.Rows.Count > 0)
                    return dtresultado.Rows.Count;
                return QuantityTries;
            }
            catch (Exception ex)
            {
                throw new Exception("GetCantidadIntentos " + ex.Message);
            }
        }

        /// <summary>
        /// Obtiene el numero de solicitudes que todavia no han finalizado, las cuales son todas aquellas
        /// que tengan el estatus auditanet diferente de 29
        /// </summary>
        /// <param name="idSolicitudUsuario">Parametro que se compara para obtener el IdSolicitudUsuario generico desde GEN-AUDITANET-SOLICITUD</param>
        /// <returns></returns>
        public int GetSolicitudesNoFinalizadas(String idSolicitudUsuario)
        {
            try
            {
                // Depends on the cached HeaderTableName in the same way as GetCantidadIntentos.
                if (string.IsNullOrEmpty(HeaderTableName))
                    throw new Exception("No se obtuvo el Encabezado");

                // Counts rows with this IdSolicitudUsuario whose status is not 29 and whose
                // document number is positive, by fetching them and reading Rows.Count. It returns
                // 0 when none match.
                DataTable dtresultado = SqlHelper.ExecuteDatatable("SELECT * FROM " + HeaderTableName + " WHERE IdSolicitudUsuario = '" + EscaparTexto(idSolicitudUsuario) + "' AND EstatusAuditaNET !=29 AND NUM_DOC > 0", ConnectionString);
                if (dtresultado != null && dtresultado.Rows.Count > 0)
                    return dtresultado.Rows.Count;
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception("GetSolicitudesNoFinalizadas: " + ex.Message);
            }
        }
        #endregion
    }
}
