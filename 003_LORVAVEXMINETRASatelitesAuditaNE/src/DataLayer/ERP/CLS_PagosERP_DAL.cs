/*
 * Stores and reads payment records of the "PagosERP" book and builds a payment audit report from
 * them. Insert and Update turn an entity into a list of typed field values for the shared book
 * functions. The finder methods query the book's header table directly and rebuild entities
 * through GetEntityObject(DataRow). CargarReporte runs the usp_RPT_PAGOS_ERP stored procedure and
 * passes its table to procesarResultado, which compares ERP data with the SAT columns of each row
 * and marks one notification template per row using day ranges loaded by CargarRangos.
 * VerifyDefaultStored should run before the report, because it creates or alters that procedure
 * from an embedded script.
 */
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP
{
    /// <summary>
    /// Each public method that fails throws a new Exception carrying only the caught message
    /// prefixed with a method label, so callers see texts such as "Insert: ..." and the original
    /// exception type is not kept.
    /// </summary>
    public class CLS_PagosERP_DAL
    {
        #region Propiedades

        /// <summary>
        /// Book name passed to every book function and used once to resolve HeaderTableName, so
        /// every query in the class targets the table mapped to this name.
        /// </summary>
        public const string BookName = "PagosERP";

        public CLS_MAESTRA MaestraDAL;
        public string ConnectionString { get; set; }

        /// <summary>
        /// Resolved only in the constructor. Stays null when no system connection string exists,
        /// and the methods that check it then return 0, return Int32.MinValue or throw, depending
        /// on the method.
        /// </summary>
        private string HeaderTableName;

        /// <summary>
        /// Set in the constructor but replaced by CargarRangos with the first configuration record
        /// each time a report is processed.
        /// </summary>
        private CLS_ConfigERPInfo Config;

        /// <summary>
        /// One entry per configured template, in configuration order, each holding {DiasMinimo,
        /// DiasMaximo}; procesarResultado reads index 3, 4 and 5 for templates 4, 5 and 6, so the
        /// configuration needs at least six templates.
        /// </summary>
        private int[][] rangosPlantillas;
        #endregion

        #region Constructores

        /// <summary>
        /// Everything is set up only when CONFIG.SystemConnectionString has a value; otherwise
        /// ConnectionString, MaestraDAL, HeaderTableName and Config all stay null and the instance
        /// cannot reach the database through its own fields.
        /// </summary>
        public CLS_PagosERP_DAL()
        {
            if (!String.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                //Asignar Cadena de Conexion
                ConnectionString = CONFIG.SystemConnectionString;

                //Proveedor de DAL de Maestra
                MaestraDAL = new CLS_MAESTRA();
                // Looked up once here, so a book mapping changed after construction is not seen by
                // this instance.
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                Config = new CLS_ConfigERPInfo();
            }
        }

        #endregion

        #region Metodos

        /// <summary>
        /// Inserta los datos del entity en el book de PagosERP.
        /// </summary>
        /// <param name="PagosERPInfo">Objeto Entity CLS_PagosERPInfo a insertar.</param>
        /// <returns>Id del registro insertado.</returns>
        public int Insert(CLS_PagosERPInfo PagosERPInfo)
        {
            // The null check throws inside the try, so the caller receives "Insert: No se recibio
            // parametro para agregar." rather than the bare message.
            try
            {
                if (PagosERPInfo != null)
                {
                    //Crear objeto con la infomarcion a actualizar
                    List<CLS_FieldValues> fields = new List<CLS_FieldValues>();
                    // The field names and their order here must match Update and the columns read
                    // in GetEntityObject(DataRow); a field added in only one place is silently not
                    // saved or not read back. The Id is not in the list because the book assigns
                    // it.
                    fields.Add(new CLS_FieldValues("Version", PagosERPInfo.Version, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("RFCEmisor", PagosERPInfo.RFCEmisor, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("OrigenComprobante", PagosERPInfo.OrigenComprobante, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("TipoComprobante", PagosERPInfo.TipoComprobante, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("NoDocumentoPago", PagosERPInfo.NoDocumentoPago, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("SeriePago", PagosERPInfo.SeriePago, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("FolioPago", PagosERPInfo.FolioPago, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("UUIDPago", PagosERPInfo.UUIDPago, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("ClaveProveedor", PagosERPInfo.ClaveProveedor, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("RFCProveedor", PagosERPInfo.RFCProveedor, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("RazonSocialProveedor", PagosERPInfo.RazonSocialProveedor, ModEnums.FieldType.STRING));
                    // Dates and numbers are sent as text from ToString(), which uses the current
                    // culture; the FieldType tag travels with the text so the book function can
                    // treat it as DATE or DOUBLE.
                    fields.Add(new CLS_FieldValues("FechaPago", PagosERPInfo.FechaPago.ToString(), ModEnums.FieldType.DATE));
                    fields.Add(new CLS_FieldValues("FormaPago", PagosERPInfo.FormaPago, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("Moneda", PagosERPInfo.Moneda, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("TipoCambio", PagosERPInfo.TipoCambio.ToString(), ModEnums.FieldType.DOUBLE));
                    fields.Add(new CLS_FieldValues("MontoPago", PagosERPInfo.MontoPago.ToString(), ModEnums.FieldType.DOUBLE));
                    fields.Add(new CLS_FieldValues("FechaRegistro", PagosERPInfo.FechaRegistro.ToString(), ModEnums.FieldType.DATE));
                    fields.Add(new CLS_FieldValues("SerieFactura", PagosERPInfo.SerieFactura, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("FolioFactura", PagosERPInfo.FolioFactura, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("UUIDFactura", PagosERPInfo.UUIDFactura, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("FechaFacturacion", PagosERPInfo.FechaFacturacion.ToString(), ModEnums.FieldType.DATE));
                    fields.Add(new CLS_FieldValues("MonedaDR", PagosERPInfo.MonedaDR, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("TipoCambioDR", PagosERPInfo.TipoCambioDR.ToString(), ModEnums.FieldType.DOUBLE));
                    fields.Add(new CLS_FieldValues("Parcialidad", PagosERPInfo.Parcialidad, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("ImporteFactura", PagosERPInfo.ImporteFactura.ToString(), ModEnums.FieldType.DOUBLE));
                    fields.Add(new CLS_FieldValues("ImportePagado", PagosERPInfo.ImportePagado.ToString(), ModEnums.FieldType.DOUBLE));
                    fields.Add(new CLS_FieldValues("SaldoFactura", PagosERPInfo.SaldoFactura.ToString(), ModEnums.FieldType.DOUBLE));
                    fields.Add(new CLS_FieldValues("Departamento", PagosERPInfo.Departamento, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("ReferenciaERP", PagosERPInfo.ReferenciaERP, ModEnums.FieldType.STRING));

                    //Actualizar Book de PagosERP
                    return Functions.InsertinBook(BookName, fields, null, ConnectionString);
                }
                else
                {
                    // Reached only for a null entity; the catch below rewraps it.
                    throw new Exception("No se recibio parametro para agregar.");
                }
            }
            catch (Exception ex)
            {
                // Wraps both the null-argument case and any failure from InsertinBook.
                throw new Exception(string.Format("Insert: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Actualiza los datos del entity en el book de PagosERP.
        /// </summary>
        /// <param name="PagosERPInfo">Objeto Entity CLS_PagosERPInfo a actualizar.</param>
        /// <returns>Cantidad de registros afectados.</returns>
        public int Update(CLS_PagosERPInfo PagosERPInfo)
        {
            // Same field mapping as Insert; the record to change is chosen by PagosERPInfo.Id,
            // passed separately below.
            try
            {
                if (PagosERPInfo != null)
                {
                    //Crear objeto con la infomarcion a actualizar
                    List<CLS_FieldValues> fields = new List<CLS_FieldValues>();
                    // Keep this list in step with Insert, otherwise an update can overwrite a
                    // column with a value the insert never wrote or leave a new column untouched.
                    fields.Add(new CLS_FieldValues("Version", PagosERPInfo.Version, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("RFCEmisor", PagosERPInfo.RFCEmisor, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("OrigenComprobante", PagosERPInfo.OrigenComprobante, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("TipoComprobante", PagosERPInfo.TipoComprobante, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("NoDocumentoPago", PagosERPInfo.NoDocumentoPago, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("SeriePago", PagosERPInfo.SeriePago, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("FolioPago", PagosERPInfo.FolioPago, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("UUIDPago", PagosERPInfo.UUIDPago, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("ClaveProveedor", PagosERPInfo.ClaveProveedor, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("RFCProveedor", PagosERPInfo.RFCProveedor, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("RazonSocialProveedor", PagosERPInfo.RazonSocialProveedor, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("FechaPago", PagosERPInfo.FechaPago.ToString(), ModEnums.FieldType.DATE));
                    fields.Add(new CLS_FieldValues("FormaPago", PagosERPInfo.FormaPago, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("Moneda", PagosERPInfo.Moneda, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("TipoCambio", PagosERPInfo.TipoCambio.ToString(), ModEnums.FieldType.DOUBLE));
                    fields.Add(new CLS_FieldValues("MontoPago", PagosERPInfo.MontoPago.ToString(), ModEnums.FieldType.DOUBLE));
                    fields.Add(new CLS_FieldValues("FechaRegistro", PagosERPInfo.FechaRegistro.ToString(), ModEnums.FieldType.DATE));
                    fields.Add(new CLS_FieldValues("SerieFactura", PagosERPInfo.SerieFactura, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("FolioFactura", PagosERPInfo.FolioFactura, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("UUIDFactura", PagosERPInfo.UUIDFactura, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("FechaFacturacion", PagosERPInfo.FechaFacturacion.ToString(), ModEnums.FieldType.DATE));
                    fields.Add(new CLS_FieldValues("MonedaDR", PagosERPInfo.MonedaDR, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("TipoCambioDR", PagosERPInfo.TipoCambioDR.ToString(), ModEnums.FieldType.DOUBLE));
                    fields.Add(new CLS_FieldValues("Parcialidad", PagosERPInfo.Parcialidad, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("ImporteFactura", PagosERPInfo.ImporteFactura.ToString(), ModEnums.FieldType.DOUBLE));
                    fields.Add(new CLS_FieldValues("ImportePagado", PagosERPInfo.ImportePagado.ToString(), ModEnums.FieldType.DOUBLE));
                    fields.Add(new CLS_FieldValues("SaldoFactura", PagosERPInfo.SaldoFactura.ToString(), ModEnums.FieldType.DOUBLE));
                    fields.Add(new CLS_FieldValues("Departamento", PagosERPInfo.Departamento, ModEnums.FieldType.STRING));
                    fields.Add(new CLS_FieldValues("ReferenciaERP", PagosERPInfo.ReferenciaERP, ModEnums.FieldType.STRING));
                    //Actualizar Book de PagosERP
                    return Functions.UpdateinBook(BookName, fields, null, PagosERPInfo.Id, ConnectionString);
                }
                else
                {
                    // Thrown for a null entity and wrapped below as "Update: ..."; the text is the
                    // same as in Insert.
                    throw new Exception("No se recibio parametro para agregar.");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Update: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Looks up a payment by its document number and returns its NUM_DOC, or 0 when the header
        /// table is unknown or no row matches. With several matching rows only the first returned
        /// is used.
        /// </summary>
        public int FindIdByDoctoPago(string DoctoPago)
        {
            try
            {
                int id = 0;
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Single quotes in the document number are doubled before it is put into the
                    // SQL text, and a null number is searched as an empty string. For example
                    // O'Brien becomes O''Brien inside the quotes.
                    string query = String.Format("SELECT * FROM {0} WHERE NoDocumentoPago='{1}'", HeaderTableName, (DoctoPago ?? string.Empty).Replace("'", "''"));

                    DataTable result = SqlHelper.ExecuteDatatable(query, ConnectionString);
                    if (result != null && result.Rows.Count > 0)
                    {
                        // Builds a full entity from the row only to read its Id, so any conversion
                        // failure in GetEntityObject(DataRow) also makes this lookup throw.
                        return GetEntityObject(result.Rows[0]).Id;
                    }
                }

                // 0 stands for "not found" here, so callers can use it as a sentinel only if the
                // book never gives a record the Id 0.
                return id;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("FindIdByDoctoPago: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene el Entity para el book PagosERP.
        /// </summary>
        /// <param name="Id">Id a buscar.</param>
        /// <returns>Objeto entity con los datos del maneja.</returns>
        public CLS_PagosERPInfo GetEntityObject(long Id)
        {
            // Unlike FindIdByDoctoPago, a missing header table throws here instead of returning a
            // sentinel, while a missing record returns null.
            try
            {
                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    // The Id is a long formatted straight into the query, so no quoting is needed
                    // for the number.
                    string query = String.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", HeaderTableName, Id);

                    DataTable result = SqlHelper.ExecuteDatatable(query, ConnectionString);
                    if (result != null && result.Rows.Count > 0)
                    {
                        return GetEntityObject(result.Rows[0]);
                    }
                    else
                    {
                        return null;
                    }
                }
                else
                {
                    throw new Exception(String.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception ex)
            {
                // The label says GetEntityObjects for both overloads, so a message alone does not
                // tell which overload failed.
                throw new Exception(String.Format("GetEntityObjects: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Regresa un objeto con los valores del data row.
        /// </summary>
        /// <param name="Row">DataRow con los datos reales.</param>
        /// <returns>Objeto entity con los datos del maneja.</returns>
        public CLS_PagosERPInfo GetEntityObject(DataRow Row)
        {
            // Maps a header-table row to an entity. Each column named here must exist in the row,
            // or the indexer throws and the call fails with "GetEntityObjects: ...".
            try
            {
                if (Row != null)
                {
                    CLS_PagosERPInfo dataObject = new CLS_PagosERPInfo();

                    if (Row["NUM_DOC"] != null)
                    {
                        // NUM_DOC is parsed with Int32.Parse, so a NULL or non-integer value
                        // throws.
                        dataObject.Id = Int32.Parse(Row["NUM_DOC"].ToString());
                    }
                    if (Row["Version"] != null)
                    {
                        // Text columns are copied with ToString(); a database NULL arrives as
                        // DBNull and becomes an empty string, not null.
                        dataObject.Version = Row["Version"].ToString();
                    }
                    if (Row["RFCEmisor"] != null)
                    {
                        dataObject.RFCEmisor = Row["RFCEmisor"].ToString();
                    }
                    if (Row["OrigenComprobante"] != null)
                    {
                        dataObject.OrigenComprobante = Row["OrigenComprobante"].ToString();
                    }
                    if (Row["TipoComprobante"] != null)
                    {
                        dataObject.TipoComprobante = Row["TipoComprobante"].ToString();
                    }
                    if (Row["NoDocumentoPago"] != null)
                    {
                        dataObject.NoDocumentoPago = Row["NoDocumentoPago"].ToString();
                    }
                    if (Row["SeriePago"] != null)
                    {
                        dataObject.SeriePago = Row["SeriePago"].ToString();
                    }
                    if (Row["FolioPago"] != null)
                    {
                        dataObject.FolioPago = Row["FolioPago"].ToString();
                    }
                    if (Row["UUIDPago"] != null)
                    {
                        dataObject.UUIDPago = Row["UUIDPago"].ToString();
                    }
                    if (Row["ClaveProveedor"] != null)
                    {
                        dataObject.ClaveProveedor = Row["ClaveProveedor"].ToString();
                    }
                    if (Row["RFCProveedor"] != null)
                    {
                        dataObject.RFCProveedor = Row["RFCProveedor"].ToString();
                    }
                    if (Row["RazonSocialProveedor"] != null)
                    {
                        dataObject.RazonSocialProveedor = Row["RazonSocialProveedor"].ToString();
                    }
                    // Dates and numbers are converted only when not DBNull, so a NULL leaves the
                    // entity's default value in place. Conversion goes through the text form with
                    // the current culture, so the culture that formats the text must also parse
                    // it.
                    if (Row["FechaPago"] != DBNull.Value)
                    {                        
                        dataObject.FechaPago = Convert.ToDateTime(Row["FechaPago"].ToString());
                    }
                    if (Row["FormaPago"] != null)
                    {
                        dataObject.FormaPago = Row["FormaPago"].ToString();
                    }
                    if (Row["Moneda"] != null)
                    {
                        dataObject.Moneda = Row["Moneda"].ToString();
                    }
                    if (Row["TipoCambio"] != DBNull.Value)
                    {
                        // Numeric columns become double here, while procesarResultado works on the
                        // same kind of values as decimal.
                        dataObject.TipoCambio = Convert.ToDouble(Row["TipoCambio"].ToString());
                    }
                    if (Row["MontoPago"] != DBNull.Value)
                    {
                        dataObject.MontoPago = Convert.ToDouble(Row["MontoPago"].ToString());
                    }
                    if (Row["FechaRegistro"] != DBNull.Value)
                    {
                        dataObject.FechaRegistro = Convert.ToDateTime(Row["FechaRegistro"].ToString());
                    }
                    if (Row["SerieFactura"] != null)
                    {
                        dataObject.SerieFactura = Row["SerieFactura"].ToString();
                    }
                    if (Row["FolioFactura"] != null)
                    {
                        dataObject.FolioFactura = Row["FolioFactura"].ToString();
                    }
                    if (Row["UUIDFactura"] != null)
                    {
                        dataObject.UUIDFactura = Row["UUIDFactura"].ToString();
                    }
                    if (Row["FechaFacturacion"] != DBNull.Value)
                    {
                        dataObject.FechaFacturacion = Convert.ToDateTime(Row["FechaFacturacion"].ToString());
                    }
                    if (Row["MonedaDR"] != null)
                    {
                        dataObject.MonedaDR = Row["MonedaDR"].ToString();
                    }
                    if (Row["TipoCambioDR"] != DBNull.Value)
                    {
                        dataObject.TipoCambioDR = Convert.ToDouble(Row["TipoCambioDR"].ToString());
                    }
                    if (Row["Parcialidad"] != null)
                    {
                        dataObject.Parcialidad = Row["Parcialidad"].ToString();
                    }
                    if (Row["ImporteFactura"] != DBNull.Value)
                    {
                        dataObject.ImporteFactura = Convert.ToDouble(Row["ImporteFactura"].ToString());
                    }
                    if (Row["ImportePagado"] != DBNull.Value)
                    {
                        dataObject.ImportePagado = Convert.ToDouble(Row["ImportePagado"].ToString());
                    }
                    if (Row["SaldoFactura"] != DBNull.Value)
                    {
                        dataObject.SaldoFactura = Convert.ToDouble(Row["SaldoFactura"].ToString());
                    }
                    if (Row["Departamento"] != null)
                    {
                        dataObject.Departamento = Row["Departamento"].ToString();
                    }
                    if (Row["ReferenciaERP"] != null)
                    {
                        dataObject.ReferenciaERP = Row["ReferenciaERP"].ToString();
                    }

                    return dataObject;
                }
                else
                {
                    // Wrapped below like every other failure of this method.
                    throw new Exception("No se recibio renglon para iniciar objecto");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObjects: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Vacía la tabla de PagosERP
        /// </summary>
        public Int32 VaciarTemp()
        {
            // Deletes every row of the header table and returns the count from ExecuteNonQuery.
            try
            {
                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    string query = String.Format("DELETE FROM {0};", HeaderTableName);

                    // ExecuteNonQuery gives the number of rows deleted.
                    return SqlHelper.ExecuteNonQuery(query, ConnectionString);
                }

                // Int32.MinValue tells the caller that no table was known, as distinct from 0,
                // which means the table was already empty.
                return Int32.MinValue;
            }
            catch (Exception ex)
            {
                // Failures are rethrown with the "VaciarTemp: " prefix and only the original
                // message.
                throw new Exception(string.Format("VaciarTemp: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene entities para el book PagosERP con rango de fecahs y tipo.
        /// </summary>
        public DataTable CargarReporte(string inicio, string final, string Tipo)
        {
            // Runs the report procedure for a date range and a type, then adds the audit columns.
            // When either date is empty, both date parameters are sent as empty strings and @tipo
            // is still sent as given.
            try
            {
                Hashtable param = new Hashtable();
                DataTable result = null;

                // Both dates must be present; a single date is ignored rather than used as an open
                // range.
                if (!String.IsNullOrEmpty(inicio) && !String.IsNullOrEmpty(final))
                {
                    //Obtenemos fechas
                    DateTime fechaInicial = Convert.ToDateTime(inicio);
                    DateTime fechaFinal = Convert.ToDateTime(final);
                    //Agregamos fechas para obtener todo el dia de los documentos
                    param.Add("@fechaInicial", fechaInicial.ToString("yyyy-MM-dd 00:00:00"));
                    // The range is widened to whole days: inicio 2024-03-05 and final 2024-03-07
                    // become 2024-03-05 00:00:00 through 2024-03-07 23:59:59. Convert.ToDateTime
                    // uses the current culture, so text it cannot parse throws and is wrapped as
                    // "CargarDatos: ...".
                    param.Add("@fechaFinal", fechaFinal.ToString("yyyy-MM-dd 23:59:59"));
                }
                else
                {
                    param.Add("@fechaInicial", "");
                    param.Add("@fechaFinal", "");
                }

                param.Add("@tipo", Tipo);

                // Uses CONFIG.SystemConnectionString directly rather than the ConnectionString
                // property; the constructor gives them the same value, but a later change to the
                // property does not affect this call.
                result = SqlHelper.GetTableFromStoredProcedure("usp_RPT_PAGOS_ERP", param, CONFIG.SystemConnectionString);
                // procesarResultado adds columns to this table, so a null result throws there and
                // is wrapped twice, first by procesarResultado and then here.
                return procesarResultado(result);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CargarDatos: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Classifies each report row in place and returns the same table. The stored procedure
        /// must supply exist, FechaPago, the ERP amounts and RFC fields, the SAT columns (MontoSAT,
        /// MontoFacturaSAT, RFCEmisorSAT, RFCReceptorSAT, MonedaSAT, UUIDFacturaSAT) and the
        /// Dif_Pago and Dif_Factura columns this method writes.
        /// </summary>
        private DataTable procesarResultado(DataTable datos)
        {
            try
            {
                // Reloads the template day ranges from the configuration on every call, so a
                // change to the configuration takes effect on the next report without a new
                // instance.
                CargarRangos();

                // Columns.Add throws when a column of that name already exists, so the same table
                // cannot go through this method twice, and the procedure must not return columns
                // with these names.
                datos.Columns.Add("msg");
                datos.Columns.Add("No", typeof(int));
                //Columnas KB
                datos.Columns.Add("ValidarExistencia");
                datos.Columns.Add("ValidarDatos");
                // ValidarExistencia and ValidarDatos hold "V" or "R" codes, while the boolean
                // columns flag which template was chosen; all of them are filled by
                // marcarPlantilla.
                datos.Columns.Add("Notificar", typeof(bool));
                datos.Columns.Add("Plantilla1", typeof(bool));
                datos.Columns.Add("Plantilla2", typeof(bool));
                datos.Columns.Add("Plantilla3", typeof(bool));
                datos.Columns.Add("Plantilla4", typeof(bool));
                datos.Columns.Add("Plantilla5", typeof(bool));
                datos.Columns.Add("Plantilla6", typeof(bool));
                datos.Columns.Add("CorreoEnviado", typeof(bool));


                string msg;
                int contador = 0;
                foreach (DataRow row in datos.Rows)
                {
                    // Numbers rows from 1 in the order the procedure returned them.
                    row["No"] = ++contador;

                    msg = string.Empty;

                    //Si se encontro el complemento de pago, hay que validar datos de los complementos SAT
                    if (Convert.ToBoolean(row["exist"]))
                    {
                        /*********************************************************
                         * Primero hacemos calculo de diferencias de pagos para visualizacion en grideview
                         * ********************************************************/
                        
                        //Diferencia del pago
                        if (row["ImportePagado"] != DBNull.Value && row["MontoSAT"] != DBNull.Value)
                        {
                            // The differences are stored only when both values are non-null. For
                            // example an ImportePagado of 1000.50 and a MontoSAT of 1000.00 give
                            // Dif_Pago 0.50; a NULL on either side leaves Dif_Pago as returned by
                            // the procedure.
                            decimal pago = Convert.ToDecimal(row["ImportePagado"].ToString());
                            decimal montoSAT = Convert.ToDecimal(row["MontoSAT"].ToString());

                            row["Dif_Pago"] = pago - montoSAT;
                        }
                        //Diferencia de la factura
                        if (row["ImporteFactura"] != DBNull.Value && row["MontoFacturaSAT"] != DBNull.Value)
                        {
                            decimal importe = Convert.ToDecimal(row["ImporteFactura"].ToString());
                            decimal montoSAT = Convert.ToDecimal(row["MontoFacturaSAT"].ToString());

                            row["Dif_Factura"] = importe - montoSAT;
                        }


                        /***********************************************************
                        * Hacemos las validaciones para enviar a las plantillas correspondientes
                        * ********************************************************/

                        //Validar RFC
                        if (row["RFCProveedor"].ToString().Trim().ToUpper() != row["RFCEmisorSAT"].ToString().Trim().ToUpper())
                        {
                            // Each mismatch appends its text with a trailing space, so several
                            // problems build one message. RFC and currency checks ignore case and
                            // surrounding spaces.
                            msg += "RFC Proveedor no coinciden ";
                        }
                        if (row["RFCEmisor"].ToString().Trim().ToUpper() != row["RFCReceptorSAT"].ToString().Trim().ToUpper())
                        {
                            msg += "RFC Emisor no coinciden ";
                        }
                        //Validar Moneda
                        if (row["MonedaDR"].ToString().Trim().ToUpper() != row["MonedaSAT"].ToString().Trim().ToUpper())
                        {
                            msg += "Monedas no coinciden ";
                        }

                        //Validar monto pagado
                        if (row["ImportePagado"].ToString().Trim() != row["MontoSAT"].ToString().Trim())
                        {
                            // The amounts are first compared as text and only checked further when
                            // the texts differ. For example "100.0" against "100" differ as text
                            // but are equal as decimals, so no message is added.
                            if (String.IsNullOrEmpty(row["ImportePagado"].ToString())) {
                                msg += "No se cargo el importe pagado ";
                            }
                            if (String.IsNullOrEmpty(row["MontoSAT"].ToString()))
                            {
                                msg += "No se pudo recuperar el importe pagado ";
                            }
                            // Both values must be present before the decimal comparison, so a
                            // missing amount produces only the "No se..." message and never a
                            // second mismatch message.
                            if (!String.IsNullOrEmpty(row["ImportePagado"].ToString()) && !String.IsNullOrEmpty(row["MontoSAT"].ToString()))
                            {
                                decimal infoPago = Convert.ToDecimal(row["ImportePagado"].ToString().Trim());
                                decimal SATPago = Convert.ToDecimal(row["MontoSAT"].ToString().Trim());

                                if (infoPago != SATPago) {
                                    msg += "Montos de Pago no coinciden ";
                                }
                            }
                        }

                        //Validar monto de Factura
                        if (row["ImporteFactura"].ToString().Trim() != row["MontoFacturaSAT"].ToString().Trim())
                        {
                            // An invoice mismatch is reported only when both amounts exist and the
                            // ERP amount is above zero, so a missing value or an ERP amount of 0
                            // or less adds no message.
                            if (!String.IsNullOrEmpty(row["ImporteFactura"].ToString())
                                && !String.IsNullOrEmpty(row["MontoFacturaSAT"].ToString()))
                            {
                                if(Convert.ToDecimal(row["ImporteFactura"].ToString()) > 0)
                                {
                                    msg += "Montos de Factura no coinciden ";
                                }
                            }
                        }

                        //Algun error, plantilla 2 o 5
                        if (!String.IsNullOrEmpty(msg))
                        {
                            // Days are the whole days from FechaPago to today's midnight,
                            // truncated. A payment dated yesterday at 15:00 gives 9 hours, so 0
                            // days. A NULL FechaPago becomes an empty string here, which
                            // Convert.ToDateTime cannot parse, and the whole report fails.
                            int diasEmision = (DateTime.Today - Convert.ToDateTime(row["FechaPago"].ToString())).Days;

                            //Plantilla 5 si paso el dia del vencimiento
                            if (diasEmision >= rangosPlantillas[4][0] && (diasEmision <= rangosPlantillas[4][1] || rangosPlantillas[4][1] == 0))
                            {
                                //NOTIFICAR
                                marcarPlantilla(row, 5);
                            }
                            else
                            {
                                //NOTIFICAR
                                marcarPlantilla(row, 2);
                            }
                        }
                        else
                        {
                            //Validar UUID facturas de pago y SAT
                            if (!row["UUIDFactura"].ToString().Equals(row["UUIDFacturaSAT"]))
                            {
                                // The UUID check runs only when every earlier check passed, so a
                                // row with both data and UUID problems gets template 2 or 5, never
                                // 3 or 6. The comparison is exact: case and spaces count, and a
                                // NULL SAT UUID counts as different.
                                msg += "UUID de facturas no coinciden ";
                            }


                            //Todo ok, Plantilla 0
                            if (String.IsNullOrEmpty(msg))
                            {
                                // Template 0 is not a case in marcarPlantilla, so an OK row keeps
                                // all template flags false, Notificar false and both validation
                                // codes "V".
                                msg = "OK";
                                //NOTIFICAR
                                marcarPlantilla(row, 0);
                            }
                            //Se encontraron diferencias entre datos, plantilla 6 o 3
                            else
                            {
                                int diasEmision = (DateTime.Today - Convert.ToDateTime(row["FechaPago"].ToString())).Days;

                                //Plantilla 6 si paso el dia del vencimiento
                                if (diasEmision >= rangosPlantillas[5][0] && (diasEmision <= rangosPlantillas[5][1] || rangosPlantillas[5][1] == 0))
                                {
                                    //NOTIFICAR
                                    marcarPlantilla(row, 6);
                                }
                                else
                                {
                                    //NOTIFICAR
                                    marcarPlantilla(row, 3);
                                }
                            }
                        }
                    }
                    //Plantilla 1 o 4
                    else
                    {
                        // Rows the procedure flags as not found skip every comparison; only the
                        // age of the payment chooses between template 4 (range at index 3) and
                        // template 1.
                        msg = "No se encontro complemento de pago";

                        int diasEmision = (DateTime.Today - Convert.ToDateTime(row["FechaPago"].ToString())).Days;

                        //Plantilla 4 si paso el dia del vencimiento
                        if (diasEmision >= rangosPlantillas[3][0] && (diasEmision <= rangosPlantillas[3][1] || rangosPlantillas[3][1] == 0))
                        {
                            //NOTIFICAR
                            marcarPlantilla(row, 4);
                        }
                        else
                        {
                            //NOTIFICAR
                            marcarPlantilla(row, 1);
                        }

                    }

                    // Written after classification so the text left in msg, including "OK", is
                    // what the grid shows.
                    row["msg"] = msg;
                }

                return datos;
            } catch(Exception ex)
            {
                // Any failure, including a too-short rangosPlantillas or a missing column, stops
                // the whole report instead of skipping the row.
                throw new Exception(string.Format("procesarResultado: {0}", ex.Message));
            } 
        }

        /// <summary>
        /// Copies the day ranges of the first configuration record into rangosPlantillas in the
        /// order of Config.Plantillas. Any failure, including a null configuration, becomes the
        /// fixed message "Fallo al cargar las configuraciones" and the cause is dropped.
        /// </summary>
        private void CargarRangos()
        {
            try
            {
                Config = new CLS_ConfigERP_DAL().GetEntityObjectTopOne();

                rangosPlantillas = new int[Config.Plantillas.Count][];
                for (int i = 0; i < Config.Plantillas.Count; i++)
                {
                    // Position i holds template i+1 only if the configuration lists its templates
                    // in that order; the order is taken exactly as it comes.
                    rangosPlantillas[i] = new int[2] { Config.Plantillas[i].DiasMinimo, Config.Plantillas[i].DiasMaximo };
                }
            } catch(Exception)
            {
                throw new Exception("Fallo al cargar las configuraciones");
            }
        }

        /// <summary>
        /// Resets every template flag and validation code, then sets the ones for the chosen
        /// template, so a row never keeps flags from an earlier classification. A number outside 1
        /// to 6 leaves the reset state.
        /// </summary>
        private void marcarPlantilla(DataRow row, int numero )
        {
            row["Plantilla1"] = false;
            row["Plantilla2"] = false;
            row["Plantilla3"] = false;
            row["Plantilla4"] = false;
            row["Plantilla5"] = false;
            row["Plantilla6"] = false;
            row["Notificar"] = false;
            // "V" is the default for both validation codes; each case below sets its own pair
            // again.
            row["ValidarExistencia"] = "V";
            row["ValidarDatos"] = "V";

            switch (numero)
            {
                case 1:
                    row["Plantilla1"] = true;
                    row["Notificar"] = true;
                    // Templates 1 and 4, the rows with no payment complement, are the only ones
                    // that mark existence as "R".
                    row["ValidarExistencia"] = "R";
                    row["ValidarDatos"] = "R";
                    break;
                case 2:
                    // Templates 2, 3, 5 and 6 all mark existence "V" and data "R"; they differ
                    // only in which template flag is set.
                    row["Plantilla2"] = true;
                    row["Notificar"] = true;
                    row["ValidarExistencia"] = "V";
                    row["ValidarDatos"] = "R";
                    break;
                case 3:
                    row["Plantilla3"] = true;
                    row["Notificar"] = true;
                    row["ValidarExistencia"] = "V";
                    row["ValidarDatos"] = "R";
                    break;
                case 4:
                    row["Plantilla4"] = true;
                    row["Notificar"] = true;
                    row["ValidarExistencia"] = "R";
                    row["ValidarDatos"] = "R";
                    break;
                case 5:
                    row["Plantilla5"] = true;
                    row["Notificar"] = true;
                    row["ValidarExistencia"] = "V";
                    row["ValidarDatos"] = "R";
                    break;
                case 6:
                    row["Plantilla6"] = true;
                    row["Notificar"] = true;
                    row["ValidarExistencia"] = "V";
                    row["ValidarDatos"] = "R";
                    break;
            }

        }

        /// <summary>
        /// Crea el procedimiento almacenado para obtener los datos del reporte de pagos ERP
        /// </summary>
        public void VerifyDefaultStored()
        {
            // Creates the report procedure when no object of that name exists, otherwise rewrites
            // it with the same script. Failures are not wrapped here, so the raw database
            // exception reaches the caller.
            if (!verifyIfStoredExists("usp_RPT_PAGOS_ERP"))
            {
                SqlHelper.ExecuteNonQuery(Properties.Resources.usp_RPT_PAGOS_ERP.ToString(), ConnectionString);
            } else
            {
                // The ALTER form is made by plain text replacement, so the script must contain
                // "CREATE PROCEDURE" with exactly this spelling and case, or the script is run
                // unchanged and fails against the existing procedure.
                SqlHelper.ExecuteNonQuery(Properties.Resources.usp_RPT_PAGOS_ERP.ToString().Replace("CREATE PROCEDURE", "ALTER PROCEDURE"), ConnectionString);
            }
        }

        /// <summary>
        /// Returns whether sysobjects holds any object with this name, of any type, so a table or
        /// view named like the procedure also counts as existing.
        /// </summary>
        private bool verifyIfStoredExists(string StoredName)
        {
            try
			{
				StringBuilder cmd = new StringBuilder();
                // The name is quoted with single quotes doubled, and a null name is searched as an
                // empty string.
                cmd.AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" + (StoredName ?? string.Empty).Replace("'", "''") + "') BEGIN");
					cmd.AppendLine("SELECT 1");
				cmd.AppendLine("END");
				cmd.AppendLine("ELSE BEGIN");
					cmd.AppendLine("SELECT 0");
				cmd.AppendLine("END");

                // The batch always returns 1 or 0, which Convert.ToBoolean turns into true or
                // false.
                return Convert.ToBoolean(SqlHelper.ExecuteScalar(cmd.ToString(), ConnectionString));
            }
            catch (Exception ex)
            {
                // Rethrows a new Exception with only the message, so the original type and stack
                // are not kept.
                throw new Exception(ex.Message);
            }
        }

        #endregion

    }
}
