/*
 * Reads, writes and deletes daily sales report records kept in a configurable book table, and
 * builds the T-SQL batches behind the sales-versus-SAT reconciliation previews. The constructor
 * resolves the connection string and, through CLS_MAESTRA, the header table name; each of the four
 * record methods checks that name before touching the database. Records are read by NUM_DOC,
 * written through Functions.InsertinBook and UpdateinBook as typed field lists, and deleted by
 * negating NUM_DOC. Every batch that reads the book table filters NUM_DOC>0, so deleted records
 * drop out of all reports. The GetString methods only return batch text, while ReconcileSales, the
 * Load methods, GetVisorAuditaNET and GetResumenAuditaNET run a caller-named stored procedure with
 * date and option parameters and return its table.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// An instance fixes its header table name once, in the constructor, so one built before the
    /// system connection string is configured keeps an empty HeaderTableName for its whole life.
    /// Setting ConnectionString afterwards redirects the stored-procedure calls, which read the
    /// property directly, but the four record methods still return without running a query.
    /// </summary>
    internal class CLS_RPTVisor_DAL
    {
        /// <summary>
        /// Encapsula un objeto del Data Access Layer para operaciones del bloque.
        /// </summary>
        private CLS_MAESTRA MaestraDal = null;
        /// <summary>
        /// Define el nombre de libro del bloque .
        /// </summary>
        public const string BookName = "ReporteVentasDiarias";//Este es el valor de la columna DES_BLOQ de la tabla dbconf_bloq. Si el valor de esa tabla cambia, cambia este valor
        /// <summary>
        /// Encapsula la cadena de conexión utilizada en el acceso a datos.
        /// </summary>
        public string ConnectionString { get; set; }
        /// <summary>
        /// Nombre de la tabla para Encabezado.
        /// </summary>
        public string HeaderTableName = string.Empty;

        /// <summary>
        /// Inicializa una instancia de la clase CLS_RPTVisor_DAL.
        /// </summary>
        public CLS_RPTVisor_DAL()
        {
            // When no system connection string is configured, the instance keeps a null
            // ConnectionString and an empty HeaderTableName. Get, Insert and Update then return
            // null or 0 without touching the database, and Delete returns 0.
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                // Every query and procedure call in this class reads the ConnectionString
                // property, so this assignment points all of them at the system database. The
                // property has a public setter, so a later change redirects those calls but does
                // not repeat the header lookup below.
                ConnectionString = CONFIG.SystemConnectionString;

                // MaestraDal is used only by the lookup on the next line, and it is given the same
                // connection string as this instance.
                MaestraDal = new CLS_MAESTRA() { ConnectionString = ConnectionString };

                // HeaderTableName is both the table named in the SELECT of GetEntityObject and the
                // UPDATE of Delete, and the guard each record method checks first. The report
                // batches further down do not use it: each resolves the table again in SQL from
                // DBMAESTRA.TAB_ENC by the block description, so renaming the book means changing
                // BookName and the literal inside every batch.
                HeaderTableName = MaestraDal.GetHeaderTableName(BookName);
            }
        }

        /// <summary>
        /// Obtiene una instancia de CLS_RPTVisor_Info correspondiente al registro especificado.
        /// </summary>
        /// <param name="Id">Identificador del registro cuyo objeto va a devolver.</param>
        /// <returns>CLS_RPTVisor_Info.</returns>
        public CLS_RPTVisor_Info GetEntityObject(int Id)
        {
            // An empty or null name skips the query and falls through to the null return, so a
            // caller gets the same null for a missing configuration as for a missing record.
            if (!string.IsNullOrEmpty(HeaderTableName))
            {
                // Id is an int, so the formatted text holds only digits and an optional minus
                // sign. Delete turns NUM_DOC negative, so after Delete(42) the row holds -42 and
                // GetEntityObject(42) finds nothing and returns null.
                string query = string.Format("SELECT * FROM {0} WHERE NUM_DOC = {1};", HeaderTableName, Id);
                // The check that follows treats a null table and a table with zero rows the same
                // way: both end in the null return.
                System.Data.DataTable table = SqlHelper.ExecuteDatatable(query, ConnectionString);

                // Only the first row is mapped; if more than one row shares the NUM_DOC, the
                // others are ignored.
                if (table != null && table.Rows.Count > 0)
                    return GetEntityObject(table.Rows[0]);
            }
            return null;
        }

        /// <summary>
        /// Obtiene una instancia de CLS_RPTVisor_Info a partir del contenido del registro.
        /// </summary>
        /// <param name="row">Valores que componen el registro.</param>
        /// <returns>CLS_RPTVisor_Info.</returns>
        private CLS_RPTVisor_Info GetEntityObject(System.Data.DataRow row)
        {
            // A null row goes to the ArgumentNullException in the else branch. The public overload
            // always passes Rows[0] of a non-empty table, which is never null, so that branch is
            // reached only by a direct call with null.
            if (row != null)
            {
                // Each property is assigned only when its column is not DBNull, so a NULL column
                // leaves the property at whatever value the CLS_RPTVisor_Info constructor gives
                // it.
                CLS_RPTVisor_Info entity = new CLS_RPTVisor_Info();

                // Every column below is read by name, so the header table must contain all of
                // them; a missing column makes the DataRow indexer throw an ArgumentException
                // instead of leaving the property unset. Num_Doc fills Id, which is the key Update
                // later passes to UpdateinBook.
                if (row["Num_Doc"] != DBNull.Value)
                    entity.Id = Convert.ToInt32(row["Num_Doc"]);

                // Convert.ToBoolean accepts a bool from a bit column and also numeric values,
                // where any non-zero value becomes true; text other than True or False throws a
                // FormatException.
                if (row["Timbrado"] != DBNull.Value)
                    entity.Timbrado = Convert.ToBoolean(row["Timbrado"]);

                // A DateTime column value passes through Convert.ToDateTime unchanged; Insert and
                // Update later send it back as the text produced by DateTime.ToString.
                if (row["Fecha_Timbrado"] != DBNull.Value)
                    entity.Fecha_Timbrado = Convert.ToDateTime(row["Fecha_Timbrado"]);

                if (row["UUIDSAT"] != DBNull.Value)
                    entity.UUIDSAT = Convert.ToString(row["UUIDSAT"]);

                if (row["FolioSAT"] != DBNull.Value)
                    entity.FolioSAT = Convert.ToString(row["FolioSAT"]);

                if (row["SerieSAT"] != DBNull.Value)
                    entity.SerieSAT = Convert.ToString(row["SerieSAT"]);

                if (row["CanceladoSAT"] != DBNull.Value)
                    entity.CanceladoSAT = Convert.ToBoolean(row["CanceladoSAT"]);

                if (row["Fecha_CancelacionSAT"] != DBNull.Value)
                    entity.Fecha_CancelacionSAT = Convert.ToDateTime(row["Fecha_CancelacionSAT"]);

                if (row["MonedaSAT"] != DBNull.Value)
                    entity.MonedaSAT = Convert.ToString(row["MonedaSAT"]);

                // The column is TipoCambioSAT while the property is spelled TipocambioSAT; Insert
                // and Update read that same property and write it back to the TipoCambioSAT
                // column.
                if (row["TipoCambioSAT"] != DBNull.Value)
                    entity.TipocambioSAT = Convert.ToDouble(row["TipoCambioSAT"]);

                if (row["SubTotalSAT"] != DBNull.Value)
                    entity.SubTotalSAT = Convert.ToDouble(row["SubTotalSAT"]);

                if (row["SubTotalSAT_MXN"] != DBNull.Value)
                    entity.SubTotalSAT_MXN = Convert.ToDouble(row["SubTotalSAT_MXN"]);

                if (row["RFCEmisor"] != DBNull.Value)
                    entity.RFCEmisor = Convert.ToString(row["RFCEmisor"]);

                if (row["RazonSocialEmisor"] != DBNull.Value)
                    entity.RazonSocialEmisor = Convert.ToString(row["RazonSocialEmisor"]);

                if (row["RFCReceptor"] != DBNull.Value)
                    entity.RFCReceptor = Convert.ToString(row["RFCReceptor"]);

                if (row["RazonSocialReceptor"] != DBNull.Value)
                    entity.RazonSocialReceptor = Convert.ToString(row["RazonSocialReceptor"]);

                if (row["Tipo_Comprobante"] != DBNull.Value)
                    entity.Tipo_Comprobante = Convert.ToString(row["Tipo_Comprobante"]);

                if (row["Nombre_Entidad"] != DBNull.Value)
                    entity.Nombre_Entidad = Convert.ToString(row["Nombre_Entidad"]);

                if (row["Cuenta"] != DBNull.Value)
                    entity.Cuenta = Convert.ToString(row["Cuenta"]);

                if (row["RFC"] != DBNull.Value)
                    entity.RFC = Convert.ToString(row["RFC"]);

                if (row["Deposito_Cliente"] != DBNull.Value)
                    entity.Deposito_Cliente = Convert.ToString(row["Deposito_Cliente"]);

                if (row["Cliente"] != DBNull.Value)
                    entity.Cliente = Convert.ToString(row["Cliente"]);

                if (row["Id_Cliente"] != DBNull.Value)
                    entity.Id_Cliente = Convert.ToString(row["Id_Cliente"]);

                if (row["Orden_Venta"] != DBNull.Value)
                    entity.Orden_Venta = Convert.ToString(row["Orden_Venta"]);

                if (row["Folio_Fiscal"] != DBNull.Value)
                    entity.Folio_Fiscal = Convert.ToString(row["Folio_Fiscal"]);

                if (row["Uuid_Fiscal"] != DBNull.Value)
                    entity.Uuid_Fiscal = Convert.ToString(row["Uuid_Fiscal"]);

                if (row["Factura"] != DBNull.Value)
                    entity.Factura = Convert.ToString(row["Factura"]);

                if (row["Razon_NC"] != DBNull.Value)
                    entity.Razon_NC = Convert.ToString(row["Razon_NC"]);

                if (row["Desc_Razon_NC"] != DBNull.Value)
                    entity.Desc_Razon_NC = Convert.ToString(row["Desc_Razon_NC"]);

                if (row["Periodo"] != DBNull.Value)
                    entity.Periodo = Convert.ToString(row["Periodo"]);

                if (row["Fecha_Factura"] != DBNull.Value)
                    entity.Fecha_Factura = Convert.ToDateTime(row["Fecha_Factura"]);

                if (row["Cve_Planta"] != DBNull.Value)
                    entity.Cve_Planta = Convert.ToString(row["Cve_Planta"]);

                if (row["Moneda"] != DBNull.Value)
                    entity.Moneda = Convert.ToString(row["Moneda"]);

                // TC_Factura is kept as text here and sent back as text (EckTipTXT) by Insert and
                // Update, unlike TipoCambioSAT, which is numeric on both sides.
                if (row["TC_Factura"] != DBNull.Value)
                    entity.TC_Factura = Convert.ToString(row["TC_Factura"]);

                if (row["Imp_Fact_Imp"] != DBNull.Value)
                    entity.Imp_Fact_Imp = Convert.ToDouble(row["Imp_Fact_Imp"]);

                if (row["Imp_Venta_MXP_Tra"] != DBNull.Value)
                    entity.Imp_Venta_MXP_Tra = Convert.ToDouble(row["Imp_Venta_MXP_Tra"]);

                if (row["Imp_Venta_USD_Tra"] != DBNull.Value)
                    entity.Imp_Venta_USD_Tra = Convert.ToDouble(row["Imp_Venta_USD_Tra"]);

                if (row["Folio"] != DBNull.Value)
                    entity.Folio = Convert.ToString(row["Folio"]);

                if (row["Serie"] != DBNull.Value)
                    entity.Serie = Convert.ToString(row["Serie"]);

                // Reporte is read as a double. The report batches select rows by comparing REPORTE
                // with the integer value of a CLS_Enums_Info.TypeReport member, so a record
                // appears in a report only when its Reporte equals that value.
                if (row["Reporte"] != DBNull.Value)
                    entity.Reporte = Convert.ToDouble(row["Reporte"]);

                if (row["TipoDocumento"] != DBNull.Value)
                    entity.TipoDocumento = Convert.ToString(row["TipoDocumento"]);

                if (row["Venta_Global"] != DBNull.Value)
                    entity.Venta_Global = Convert.ToString(row["Venta_Global"]);

                if (row["Mes_Timbrado"] != DBNull.Value)
                    entity.Mes_Timbrado = Convert.ToString(row["Mes_Timbrado"]);


                // Only the columns listed above are mapped; any other column returned by SELECT *
                // is ignored.
                return entity;
            }
            else
            {
                throw new ArgumentNullException("El Valor del registro especificado está vacio.");
            }
        }


        /// <summary>
        /// Crea un nuevo registro en el almacén primario de datos, a partir de un objeto de negocios.
        /// </summary>
        /// <param name="ReporteVentasDiarias">Objeto de negocios a insertar.</param>
        /// <returns>int: Código del registro insertado o 0 si no se insertó.</returns>
        public int Insert(CLS_RPTVisor_Info ReporteVentasDiarias)
        {
            // Any exception from building the list or from InsertinBook is caught below and
            // rethrown as a plain Exception carrying only the original message, so callers cannot
            // catch the original exception type.
            try
            {
                // A null entity skips everything and returns 0, the same value an unconfigured
                // instance returns.
                if (ReporteVentasDiarias != null)
                {

                    // NUM_DOC is not sent; every other mapped column is, with the same names and
                    // order that GetEntityObject reads, and the Update list repeats them, so the
                    // three must change together. Booleans, dates and numbers become text through
                    // ToString(), which follows the current thread culture: a double 1234.5
                    // becomes "1234,5" under a culture with a comma decimal separator. Text
                    // properties go in untrimmed and may be null. Each value carries a
                    // ModEnums.FieldType tag: EckTipNUM for booleans and numbers, EckTipDAT for
                    // dates, EckTipTXT for text.
                    List<CLS_FieldValues> Values = new List<CLS_FieldValues>
                    {
                        new CLS_FieldValues("Timbrado", ReporteVentasDiarias.Timbrado.ToString().Trim(), ModEnums.FieldType.EckTipNUM),
                        new CLS_FieldValues("Fecha_Timbrado", ReporteVentasDiarias.Fecha_Timbrado.ToString().Trim(), ModEnums.FieldType.EckTipDAT),
                        new CLS_FieldValues("UUIDSAT", ReporteVentasDiarias.UUIDSAT, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("FolioSAT", ReporteVentasDiarias.FolioSAT, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("SerieSAT", ReporteVentasDiarias.SerieSAT, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("CanceladoSAT", ReporteVentasDiarias.CanceladoSAT.ToString().Trim(), ModEnums.FieldType.EckTipNUM),
                        new CLS_FieldValues("Fecha_CancelacionSAT", ReporteVentasDiarias.Fecha_CancelacionSAT.ToString().Trim(), ModEnums.FieldType.EckTipDAT),
                        new CLS_FieldValues("MonedaSAT", ReporteVentasDiarias.MonedaSAT, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("TipoCambioSAT", ReporteVentasDiarias.TipocambioSAT.ToString().Trim(), ModEnums.FieldType.EckTipNUM),
                        new CLS_FieldValues("SubTotalSAT", ReporteVentasDiarias.SubTotalSAT.ToString().Trim(), ModEnums.FieldType.EckTipNUM),
                        new CLS_FieldValues("SubTotalSAT_MXN", ReporteVentasDiarias.SubTotalSAT_MXN.ToString().Trim(), ModEnums.FieldType.EckTipNUM),
                        new CLS_FieldValues("RFCEmisor", ReporteVentasDiarias.RFCEmisor, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("RazonSocialEmisor", ReporteVentasDiarias.RazonSocialEmisor, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("RFCReceptor", ReporteVentasDiarias.RFCReceptor, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("RazonSocialReceptor", ReporteVentasDiarias.RazonSocialReceptor, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Tipo_Comprobante", ReporteVentasDiarias.Tipo_Comprobante, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Nombre_Entidad", ReporteVentasDiarias.Nombre_Entidad, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Cuenta", ReporteVentasDiarias.Cuenta, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("RFC", ReporteVentasDiarias.RFC, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Deposito_Cliente", ReporteVentasDiarias.Deposito_Cliente, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Cliente", ReporteVentasDiarias.Cliente, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Id_Cliente", ReporteVentasDiarias.Id_Cliente, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Orden_Venta", ReporteVentasDiarias.Orden_Venta, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Folio_Fiscal", ReporteVentasDiarias.Folio_Fiscal, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Uuid_Fiscal", ReporteVentasDiarias.Uuid_Fiscal, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Factura", ReporteVentasDiarias.Factura, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Razon_NC", ReporteVentasDiarias.Razon_NC, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Desc_Razon_NC", ReporteVentasDiarias.Desc_Razon_NC, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Periodo", ReporteVentasDiarias.Periodo, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Fecha_Factura", ReporteVentasDiarias.Fecha_Factura.ToString().Trim(), ModEnums.FieldType.EckTipDAT),
                        new CLS_FieldValues("Cve_Planta", ReporteVentasDiarias.Cve_Planta, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Moneda", ReporteVentasDiarias.Moneda, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("TC_Factura", ReporteVentasDiarias.TC_Factura, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Imp_Fact_Imp", ReporteVentasDiarias.Imp_Fact_Imp.ToString().Trim(), ModEnums.FieldType.EckTipNUM),
                        new CLS_FieldValues("Imp_Venta_MXP_Tra", ReporteVentasDiarias.Imp_Venta_MXP_Tra.ToString().Trim(), ModEnums.FieldType.EckTipNUM),
                        new CLS_FieldValues("Imp_Venta_USD_Tra", ReporteVentasDiarias.Imp_Venta_USD_Tra.ToString().Trim(), ModEnums.FieldType.EckTipNUM),
                        new CLS_FieldValues("Folio", ReporteVentasDiarias.Folio, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Serie", ReporteVentasDiarias.Serie, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Reporte", ReporteVentasDiarias.Reporte.ToString().Trim(), ModEnums.FieldType.EckTipNUM),
                        new CLS_FieldValues("TipoDocumento", ReporteVentasDiarias.TipoDocumento, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Venta_Global", ReporteVentasDiarias.Venta_Global, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Mes_Timbrado", ReporteVentasDiarias.Mes_Timbrado, ModEnums.FieldType.EckTipTXT),

                    };

                    // InsertinBook receives the book name, not HeaderTableName; the
                    // HeaderTableName check only decides whether the insert is attempted. Its
                    // result is returned directly as the method's result.
                    if (!string.IsNullOrEmpty(HeaderTableName))
                        return Functions.InsertinBook(BookName, Values, null, ConnectionString);

                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            // Reached for a null entity or an empty HeaderTableName, and 0 is also the value the
            // summary gives for a record that was not inserted.
            return 0;
        }


        /// <summary>
        /// Actualiza en el almacén primario de datos el registro correspondiente al objeto propietario del método.
        /// </summary>
        /// <param name="ReporteVentasDiarias">Objeto de negocios a actualizar.</param>
        /// <returns>int: 0 = Ok, -1 = Error.</returns>
        public int Update(CLS_RPTVisor_Info ReporteVentasDiarias)
        {
            try
            {
                // As in Insert, a null entity or an empty HeaderTableName returns 0 without
                // calling UpdateinBook.
                if (ReporteVentasDiarias != null)
                {
                    // The same columns, types and conversions as the Insert list. NUM_DOC is not
                    // included because the record is identified by the Id argument passed to
                    // UpdateinBook below; a column added to only one of the two lists would be
                    // written on one path only.
                    List<CLS_FieldValues> Values = new List<CLS_FieldValues>
                    {
                        new CLS_FieldValues("Timbrado", ReporteVentasDiarias.Timbrado.ToString().Trim(), ModEnums.FieldType.EckTipNUM),
                        new CLS_FieldValues("Fecha_Timbrado", ReporteVentasDiarias.Fecha_Timbrado.ToString().Trim(), ModEnums.FieldType.EckTipDAT),
                        new CLS_FieldValues("UUIDSAT", ReporteVentasDiarias.UUIDSAT, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("FolioSAT", ReporteVentasDiarias.FolioSAT, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("SerieSAT", ReporteVentasDiarias.SerieSAT, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("CanceladoSAT", ReporteVentasDiarias.CanceladoSAT.ToString().Trim(), ModEnums.FieldType.EckTipNUM),
                        new CLS_FieldValues("Fecha_CancelacionSAT", ReporteVentasDiarias.Fecha_CancelacionSAT.ToString().Trim(), ModEnums.FieldType.EckTipDAT),
                        new CLS_FieldValues("MonedaSAT", ReporteVentasDiarias.MonedaSAT, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("TipoCambioSAT", ReporteVentasDiarias.TipocambioSAT.ToString().Trim(), ModEnums.FieldType.EckTipNUM),
                        new CLS_FieldValues("SubTotalSAT", ReporteVentasDiarias.SubTotalSAT.ToString().Trim(), ModEnums.FieldType.EckTipNUM),
                        new CLS_FieldValues("SubTotalSAT_MXN", ReporteVentasDiarias.SubTotalSAT_MXN.ToString().Trim(), ModEnums.FieldType.EckTipNUM),
                        new CLS_FieldValues("RFCEmisor", ReporteVentasDiarias.RFCEmisor, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("RazonSocialEmisor", ReporteVentasDiarias.RazonSocialEmisor, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("RFCReceptor", ReporteVentasDiarias.RFCReceptor, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("RazonSocialReceptor", ReporteVentasDiarias.RazonSocialReceptor, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Tipo_Comprobante", ReporteVentasDiarias.Tipo_Comprobante, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Nombre_Entidad", ReporteVentasDiarias.Nombre_Entidad, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Cuenta", ReporteVentasDiarias.Cuenta, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("RFC", ReporteVentasDiarias.RFC, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Deposito_Cliente", ReporteVentasDiarias.Deposito_Cliente, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Cliente", ReporteVentasDiarias.Cliente, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Id_Cliente", ReporteVentasDiarias.Id_Cliente, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Orden_Venta", ReporteVentasDiarias.Orden_Venta, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Folio_Fiscal", ReporteVentasDiarias.Folio_Fiscal, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Uuid_Fiscal", ReporteVentasDiarias.Uuid_Fiscal, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Factura", ReporteVentasDiarias.Factura, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Razon_NC", ReporteVentasDiarias.Razon_NC, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Desc_Razon_NC", ReporteVentasDiarias.Desc_Razon_NC, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Periodo", ReporteVentasDiarias.Periodo, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Fecha_Factura", ReporteVentasDiarias.Fecha_Factura.ToString().Trim(), ModEnums.FieldType.EckTipDAT),
                        new CLS_FieldValues("Cve_Planta", ReporteVentasDiarias.Cve_Planta, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Moneda", ReporteVentasDiarias.Moneda, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("TC_Factura", ReporteVentasDiarias.TC_Factura, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Imp_Fact_Imp", ReporteVentasDiarias.Imp_Fact_Imp.ToString().Trim(), ModEnums.FieldType.EckTipNUM),
                        new CLS_FieldValues("Imp_Venta_MXP_Tra", ReporteVentasDiarias.Imp_Venta_MXP_Tra.ToString().Trim(), ModEnums.FieldType.EckTipNUM),
                        new CLS_FieldValues("Imp_Venta_USD_Tra", ReporteVentasDiarias.Imp_Venta_USD_Tra.ToString().Trim(), ModEnums.FieldType.EckTipNUM),
                        new CLS_FieldValues("Folio", ReporteVentasDiarias.Folio, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Serie", ReporteVentasDiarias.Serie, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Reporte", ReporteVentasDiarias.Reporte.ToString().Trim(), ModEnums.FieldType.EckTipNUM),
                        new CLS_FieldValues("TipoDocumento", ReporteVentasDiarias.TipoDocumento, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Venta_Global", ReporteVentasDiarias.Venta_Global, ModEnums.FieldType.EckTipTXT),
                        new CLS_FieldValues("Mes_Timbrado", ReporteVentasDiarias.Mes_Timbrado, ModEnums.FieldType.EckTipTXT),
                    };

                    // ReporteVentasDiarias.Id is the NUM_DOC value GetEntityObject read, so an
                    // entity obtained from GetEntityObject can be edited and passed back here to
                    // update the same record.
                    if (!string.IsNullOrEmpty(HeaderTableName))
                        return Functions.UpdateinBook(BookName, Values, null, ReporteVentasDiarias.Id, ConnectionString);
                }
            }
            catch (Exception ex)
            {
                // Failures are rethrown as a plain Exception with only the original message, as in
                // Insert.
                throw new Exception(ex.Message);
            }
            return 0;
        }

        /// <summary>
        /// Elimina el registro especificado en el almacén primario de datos.
        /// </summary>
        /// <param name="Id">Id del registro a eliminar.</param>
        /// <returns>int: 0 = Ok, -1 = Error.</returns>
        public int Delete(int Id)
        {
            // With no header table there is no table to name in the command, so 0 is returned
            // without touching the database.
            if (string.IsNullOrEmpty(HeaderTableName))
                return 0;
            // The row is not removed: NUM_DOC is multiplied by -1, so document 42 becomes -42 and
            // its other columns stay as they were. Every report batch filters NUM_DOC>0 and
            // GetEntityObject looks up the positive number, so the record disappears from both; a
            // second Delete(42) matches no row.
            string Command = string.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id);

            return Convert.ToInt32(SqlHelper.ExecuteNonQuery(Command, ConnectionString));
        }


        #region Generación de informes
        /// <summary>
        /// Guarda la conciliación de ventas
        /// </summary>
        /// <param name="Procedure"></param>
        /// <returns></returns>
        public string ReconcileSales(string Procedure)
        {
            try
            {
                // message stays empty unless the procedure returns at least one row, and only the
                // errMessage column of the first row is read.
                string message = "";

                System.Collections.Hashtable ht = new System.Collections.Hashtable();

                // @USUARIO is the only parameter, taken from the login of the global gUsuario; the
                // procedure name itself comes from the caller.
                ht.Add("@USUARIO", gUsuario.Login);

                DataTable result = SqlHelper.GetTableFromStoredProcedure(Procedure, ht, this.ConnectionString, 999);

                if (result != null && result.Rows.Count > 0)
                {
                    // A missing errMessage column makes the row indexer throw, which the catch
                    // below wraps like any other failure; a DBNull value converts to an empty
                    // string and counts as success.
                    message = result.Rows[0]["errMessage"].ToString();
                }

                if (!string.IsNullOrEmpty(message))
                {
                    // A non-empty errMessage becomes an exception here and is caught by this
                    // method's own catch, so the caller receives the procedure's text prefixed
                    // with "CLS_ReporteVentasDiarias_DAL.ReconcileSales: ".
                    throw new Exception(message);
                }

                // This return is reached only with an empty message, so a successful call always
                // returns an empty string and errors arrive only as exceptions.
                return message;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.ReconcileSales: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Genera el query para realizar Vista Previa de Conciliacion Ventas Vs Sat
        /// </summary>
        /// <returns></returns>
        public string GetStringLoadConciliation()
        {
            try
            {
                // The method only assembles text and runs nothing. The batch uses @FHAINI, @FHAFIN
                // and @TIPOFECHA without declaring them, so whatever executes it must supply them
                // as parameters; these are the names LoadVentasVSSAT sends.
                StringBuilder query = new StringBuilder();

                query.AppendLine("DECLARE @BOOKREPORTE NVARCHAR(50)");
                query.AppendLine("DECLARE @SQL NVARCHAR(MAX)");
                query.AppendLine("");
                // The table name is looked up in SQL: the first active (ESTATUS 'A') DBCONF_BLOQ
                // entry whose description equals the BookName value, then its TAB_ENC in
                // DBMAESTRA. A table name cannot be a variable in a static statement, so every
                // read of that table below is built as text in @SQL and run through SP_EXECUTESQL.
                query.AppendLine("SET @BOOKREPORTE = (SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ =( SELECT TOP 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ='ReporteVentasDiarias' AND ESTATUS='A' ));");
                query.AppendLine("");
                // #TMP is created in the outer batch so the INSERT run by SP_EXECUTESQL can fill
                // it and the outer SELECT can still read it; a temporary table created inside the
                // dynamic statement would be dropped when that statement ends. The INSERT has no
                // column list, so the SELECT fills #TMP by position, and a new column must sit at
                // the same position in both.
                query.AppendLine("CREATE TABLE #TMP (TIMBRADO BIT,FECHA_TIMBRADO DATETIME,MES_TIMBRADO NVARCHAR(50), FECHA_FACTURA DATETIME,UUIDSAT NVARCHAR(50),FOLIOSAT NVARCHAR(50),SERIESAT NVARCHAR(50),CANCELADOSAT BIT,FECHA_CANCELACIONSAT DATETIME, SUBTOTALSAT FLOAT, TIPOCAMBIOSAT FLOAT, MONEDASAT NVARCHAR(50),SUBTOTALSAT_MXN FLOAT,TIPO_COMPROBANTE NVARCHAR(50),RFCEMISOR NVARCHAR(50), RAZONSOCIALEMISOR NVARCHAR(MAX),RFCRECEPTOR NVARCHAR(50), RAZONSOCIALRECEPTOR NVARCHAR(MAX),");
                query.AppendLine("NOMBRE_ENTIDAD NVARCHAR (MAX), CUENTA NVARCHAR (50), RFC NVARCHAR (50), DEPOSITO_CLIENTE NVARCHAR (500), CLIENTE NVARCHAR (500), ID_CLIENTE NVARCHAR (50), ORDEN_VENTA NVARCHAR (50), FOLIO_FISCAL NVARCHAR (50), UUID_FISCAL NVARCHAR (50),");
                query.AppendLine("FACTURA NVARCHAR (100), RAZON_NC NVARCHAR (50), DESC_RAZON_NC NVARCHAR (500), PERIODO NVARCHAR (50), CVE_PLANTA NVARCHAR (50), MONEDA NVARCHAR (50), TC_FACTURA FLOAT, IMP_FACT_IMP FLOAT, IMP_VENTA_MXP_TRA FLOAT, IMP_VENTA_USD_TRA FLOAT, FOLIO NVARCHAR (50), SERIE NVARCHAR (50), REPORTE INT, TIPODOCUMENTO NVARCHAR(50), VENTA_GLOBAL VARCHAR(2))");
                query.AppendLine("");
                // CHAR(13) after each fragment keeps the words of adjacent fragments apart;
                // without it, 'FROM '+@BOOKREPORTE followed by 'WHERE ...' would run the table
                // name and WHERE together into one word.
                query.AppendLine("SET @SQL = 'INSERT INTO #TMP'+ CHAR(13)");
                query.AppendLine("SET @SQL = @SQL +'SELECT TIMBRADO, FECHA_TIMBRADO,MES_TIMBRADO, FECHA_FACTURA ,UUIDSAT, FOLIOSAT, SERIESAT, CANCELADOSAT, FECHA_CANCELACIONSAT, SUBTOTALSAT, TIPOCAMBIOSAT, MONEDASAT,'+ CHAR(13) ");
                query.AppendLine("SET @SQL = @SQL +'SUBTOTALSAT_MXN, TIPO_COMPROBANTE, RFCEMISOR, RAZONSOCIALEMISOR, RFCRECEPTOR, RAZONSOCIALRECEPTOR, NOMBRE_ENTIDAD, CUENTA, RFC,'+ CHAR(13)");
                query.AppendLine("SET @SQL = @SQL +'DEPOSITO_CLIENTE, CLIENTE, ID_CLIENTE, ORDEN_VENTA, FOLIO_FISCAL, UUID_FISCAL, FACTURA, RAZON_NC, DESC_RAZON_NC, PERIODO,CVE_PLANTA,'+ CHAR(13)");
                query.AppendLine("SET @SQL = @SQL +'MONEDA, TC_FACTURA, IMP_FACT_IMP FLOAT, IMP_VENTA_MXP_TRA FLOAT, IMP_VENTA_USD_TRA, FOLIO, SERIE, REPORTE, TIPODOCUMENTO,VENTA_GLOBAL'+ CHAR(13)");
                query.AppendLine("SET @SQL = @SQL +'FROM '+@BOOKREPORTE + CHAR(13) ");

                // @TIPOFECHA chooses the date the range applies to: 0 filters on FECHA_FACTURA and
                // 1 on FECHA_TIMBRADO. Any other value appends no WHERE clause, so the dynamic
                // statement then copies every row of the book table.
                query.AppendLine("IF (@TIPOFECHA=0) BEGIN");
                // Doubled quotes inside the literal become single quotes in @SQL, so each bound is
                // embedded as quoted text in CONVERT style 121, yyyy-mm-dd hh:mi:ss.mmm.
                // DATEADD(dd, DATEDIFF(dd, 0, x), 0) cuts a value to midnight and is applied to
                // the column and to both bounds, so BETWEEN compares whole days and a row stamped
                // in the evening of the end day is still included. REPORTE is compared with the
                // integer value of TypeReport.ConciliacionLayoutVsSAT, inserted by string.Format
                // when the text is built.
                query.AppendLine(string.Format("\tSET @SQL=  @SQL + 'WHERE NUM_DOC>0 AND REPORTE= {0} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)));
                query.AppendLine("END");
                query.AppendLine("ELSE BEGIN");
                query.AppendLine("\tIF (@TIPOFECHA=1)BEGIN");
                query.AppendLine(string.Format("\t\tSET @SQL=  @SQL + 'WHERE NUM_DOC>0 AND REPORTE= {0} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)));
                query.AppendLine("\tEND");
                query.AppendLine("END");

                // SP_EXECUTESQL runs the assembled INSERT in its own scope; the statements after
                // it read #TMP back in the outer batch.
                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");
                // The result is sorted by the same date the filter used, so the branch on
                // @TIPOFECHA is repeated; any value other than 0 sorts by FECHA_TIMBRADO.
                query.AppendLine("IF (@TIPOFECHA= 0)BEGIN");
                query.AppendLine("SELECT * FROM #TMP ORDER BY FECHA_FACTURA");
                query.AppendLine("END ELSE BEGIN ");
                query.AppendLine("\tSELECT * FROM #TMP ORDER BY FECHA_TIMBRADO");
                query.AppendLine("END");
                query.AppendLine("");
                // Dropping #TMP lets the batch run again on the same connection without CREATE
                // TABLE failing because #TMP already exists.
                query.AppendLine("DROP TABLE #TMP");

                return query.ToString();

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.GetStringLoadConciliation: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Genera el query para realizar Vista Previa de Layout Sin CFDI
        /// </summary>
        /// <returns></returns>
        public string GetStringLayoutSinCFDI()
        {
            try
            {
                StringBuilder query = new StringBuilder();

                query.AppendLine("DECLARE @BOOKREPORTE NVARCHAR(50)");
                query.AppendLine("DECLARE @SQL NVARCHAR(MAX)");
                query.AppendLine("");
                query.AppendLine("SET @BOOKREPORTE = (SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ =( SELECT TOP 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ='ReporteVentasDiarias' AND ESTATUS='A' ));");
                query.AppendLine("");
                // #TMP holds only the sales layout columns plus FECHA_FACTURA, REPORTE,
                // TIPODOCUMENTO and VENTA_GLOBAL; no SAT column is read, and the SELECT below
                // again fills the table by position.
                query.AppendLine("CREATE TABLE #TMP (NOMBRE_ENTIDAD NVARCHAR (MAX), CUENTA NVARCHAR (50), RFC NVARCHAR (50), DEPOSITO_CLIENTE NVARCHAR (500), CLIENTE NVARCHAR (500), ID_CLIENTE NVARCHAR (50), ORDEN_VENTA NVARCHAR (50), FOLIO_FISCAL NVARCHAR (50), UUID_FISCAL NVARCHAR (50),");
                query.AppendLine("FACTURA NVARCHAR (100), RAZON_NC NVARCHAR (50), DESC_RAZON_NC NVARCHAR (500), PERIODO NVARCHAR (50), CVE_PLANTA NVARCHAR (50), MONEDA NVARCHAR (50), TC_FACTURA FLOAT, IMP_FACT_IMP FLOAT, IMP_VENTA_MXP_TRA FLOAT, IMP_VENTA_USD_TRA FLOAT, FOLIO NVARCHAR (50), SERIE NVARCHAR (50), FECHA_FACTURA DATETIME,REPORTE INT, TIPODOCUMENTO NVARCHAR(50), VENTA_GLOBAL NVARCHAR(2))");
                query.AppendLine("");
                query.AppendLine("SET @SQL = 'INSERT INTO #TMP'+ CHAR(13)");
                query.AppendLine("SET @SQL = @SQL +'SELECT NOMBRE_ENTIDAD, CUENTA, RFC,'+ CHAR(13)");
                query.AppendLine("SET @SQL = @SQL +'DEPOSITO_CLIENTE, CLIENTE, ID_CLIENTE, ORDEN_VENTA, FOLIO_FISCAL, UUID_FISCAL, FACTURA, RAZON_NC, DESC_RAZON_NC, PERIODO,CVE_PLANTA,'+ CHAR(13) ");
                query.AppendLine("SET @SQL = @SQL +'MONEDA, TC_FACTURA, IMP_FACT_IMP FLOAT, IMP_VENTA_MXP_TRA FLOAT, IMP_VENTA_USD_TRA, FOLIO, SERIE, FECHA_FACTURA,REPORTE, TIPODOCUMENTO,VENTA_GLOBAL'+ CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + 'FROM ' +@BOOKREPORTE + CHAR(13) ");
                // AND binds tighter than OR, so the fiscal condition reads (Folio_Fiscal or
                // Uuid_Fiscal not empty) OR (both empty AND TipoDocumento is 'NA'): a row with
                // both fiscal fields empty is kept with TipoDocumento 'NA' and left out with
                // 'SWAPS'. ISNULL makes NULL and empty text equivalent. The range always uses
                // FECHA_FACTURA, so this batch needs only @FHAINI and @FHAFIN, the two parameters
                // LoadVentasSinCFDI sends, and REPORTE must equal TypeReport.LayoutSinSAT.
                query.AppendLine(string.Format("SET @SQL = @SQL + 'WHERE  NUM_DOC>0 AND REPORTE ={0} AND ((ISNULL(Folio_Fiscal,'''')<>'''' OR ISNULL(Uuid_Fiscal,'''')<>'''') OR (ISNULL(Folio_Fiscal,'''')='''' AND ISNULL(Uuid_Fiscal,'''')='''') AND ISNULL(TipoDocumento,'''')=''NA'') AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.LayoutSinSAT)));


                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");

                // This SELECT has no ORDER BY, so rows come back in no defined order.
                query.AppendLine("SELECT * FROM #TMP");
                query.AppendLine("");

                query.AppendLine("DROP TABLE #TMP");

                return query.ToString();

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.GetStringLayoutSinCFDI: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Genera el query para realizar Vista Previa de CFDI Sin Layout
        /// </summary>
        /// <returns></returns>
        public string GetStringCFDISinLayout()
        {
            try
            {
                StringBuilder query = new StringBuilder();

                query.AppendLine("DECLARE @BOOKREPORTE NVARCHAR(50)");
                query.AppendLine("DECLARE @SQL NVARCHAR(MAX)");
                query.AppendLine("");
                // #TMP holds only SAT columns; the SELECT below fills them by position, so the two
                // CASE expressions land in SUBTOTALSAT and SUBTOTALSAT_MXN. The order of this
                // CREATE and the @BOOKREPORTE lookup does not matter, because both only have to
                // exist before SP_EXECUTESQL runs.
                query.AppendLine("CREATE TABLE #TMP (TIMBRADO BIT,FECHA_TIMBRADO DATETIME,UUIDSAT NVARCHAR(50),FOLIOSAT NVARCHAR(50),SERIESAT NVARCHAR(50),CANCELADOSAT BIT,FECHA_CANCELACIONSAT DATETIME, TIPOCAMBIOSAT FLOAT, MONEDASAT NVARCHAR(50), SUBTOTALSAT FLOAT,SUBTOTALSAT_MXN FLOAT,TIPO_COMPROBANTE NVARCHAR(50),RFCEMISOR NVARCHAR(50), RAZONSOCIALEMISOR NVARCHAR(MAX),RFCRECEPTOR NVARCHAR(50), RAZONSOCIALRECEPTOR NVARCHAR(MAX))");
                query.AppendLine("");
                query.AppendLine("SET @BOOKREPORTE = (SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ =( SELECT TOP 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ='ReporteVentasDiarias' AND ESTATUS='A' ));");
                query.AppendLine("");
                query.AppendLine("SET @SQL= 'INSERT INTO #TMP'+ CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + 'SELECT TIMBRADO, FECHA_TIMBRADO, UUIDSAT, FOLIOSAT, SERIESAT, CANCELADOSAT, FECHA_CANCELACIONSAT, TIPOCAMBIOSAT, MONEDASAT,' + CHAR(13)");
                // Documents whose TIPO_COMPROBANTE is 'EGRESO' get a negative subtotal, so one of
                // 100 appears as -100 and nets against the other documents when the column is
                // added up.
                query.AppendLine("SET @SQL = @SQL + 'CASE WHEN TIPO_COMPROBANTE =''EGRESO'' THEN SUBTOTALSAT*(-1) ELSE SUBTOTALSAT END AS SUBTOTALSAT,'+CHAR(13)");
                // The second CASE, stored in SUBTOTALSAT_MXN, is recomputed from SUBTOTALSAT
                // instead of reading the stored SubTotalSAT_MXN: the amount is multiplied by
                // TipoCambioSAT only when the rate is greater than 1, and ISNULL makes a missing
                // rate count as not greater than 1. An 'EGRESO' of 100 at rate 20 gives -100 and
                // -2000; an income of 100 at rate 1 or NULL gives 100 and 100.
                query.AppendLine("SET @SQL = @SQL + 'CASE'+CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + 'WHEN TIPO_COMPROBANTE =''EGRESO''THEN'+CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + 'CASE WHEN ISNULL(TipoCambioSAT,1)>1 THEN SUBTOTALSAT*(-1) * TipoCambioSAT ELSE SUBTOTALSAT*(-1) END'+CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + 'ELSE'+CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + '\tCASE WHEN ISNULL(TipoCambioSAT,0)> 1 THEN SUBTOTALSAT *TipoCambioSAT ELSE SUBTOTALSAT END'+CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + 'END,'+CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + 'TIPO_COMPROBANTE,RFCEMISOR, RAZONSOCIALEMISOR,RFCRECEPTOR, RAZONSOCIALRECEPTOR'+CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + 'FROM '+ @BOOKREPORTE + CHAR(13)");
                // Filters on FECHA_TIMBRADO only, with REPORTE equal to TypeReport.SATSinLayout,
                // so it needs just @FHAINI and @FHAFIN, the parameters LoadCFDISinVentas sends.
                query.AppendLine(string.Format("SET @SQL = @SQL + 'WHERE  NUM_DOC>0 AND REPORTE= {0} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0,'''+CONVERT(VARCHAR, @FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR, @FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.SATSinLayout)));
                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");
                // Cancelled documents stay in the result with both amounts set to 0, so they are
                // listed but add nothing to totals; ISNULL treats a NULL flag as not cancelled.
                query.AppendLine("UPDATE #TMP SET SubTotalSAT=0 , SubTotalSAT_MXN =0 WHERE ISNULL(CANCELADOSAT,0) =1");
                query.AppendLine("");

                query.AppendLine("SELECT * FROM #TMP");
                query.AppendLine("");
                query.AppendLine("DROP TABLE #TMP");

                return query.ToString();

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.GetStringCFDISinLayout: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Genera el query para realizar Vista Previa de Ventas Globales
        /// </summary>
        /// <returns></returns>
        public string GetStringGlobalSales()
        {
            try
            {
                StringBuilder query = new StringBuilder();

                query.AppendLine("DECLARE @BOOKREPORTE NVARCHAR(50)");
                query.AppendLine("DECLARE @SQL NVARCHAR(MAX)");
                query.AppendLine("");
                // Same temporary table, sign rules, rate conversion and zeroing of cancelled
                // documents as GetStringCFDISinLayout; only the REPORTE value in the filter
                // differs.
                query.AppendLine("CREATE TABLE #TMP (TIMBRADO BIT,FECHA_TIMBRADO DATETIME,UUIDSAT NVARCHAR(50),FOLIOSAT NVARCHAR(50),SERIESAT NVARCHAR(50),CANCELADOSAT BIT,FECHA_CANCELACIONSAT DATETIME, TIPOCAMBIOSAT FLOAT, MONEDASAT NVARCHAR(50), SUBTOTALSAT FLOAT,SUBTOTALSAT_MXN FLOAT,TIPO_COMPROBANTE NVARCHAR(50),RFCEMISOR NVARCHAR(50), RAZONSOCIALEMISOR NVARCHAR(MAX),RFCRECEPTOR NVARCHAR(50), RAZONSOCIALRECEPTOR NVARCHAR(MAX))");
                query.AppendLine("");
                query.AppendLine("SET @BOOKREPORTE = (SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ =( SELECT TOP 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ='ReporteVentasDiarias' AND ESTATUS='A' ));");
                query.AppendLine("");
                query.AppendLine("SET @SQL= 'INSERT INTO #TMP'+ CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + 'SELECT TIMBRADO, FECHA_TIMBRADO, UUIDSAT, FOLIOSAT, SERIESAT, CANCELADOSAT, FECHA_CANCELACIONSAT, TIPOCAMBIOSAT, MONEDASAT,' + CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + 'CASE WHEN TIPO_COMPROBANTE =''EGRESO'' THEN SUBTOTALSAT*(-1) ELSE SUBTOTALSAT END AS SUBTOTALSAT,'+CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + 'CASE'+CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + 'WHEN TIPO_COMPROBANTE =''EGRESO''THEN'+CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + 'CASE WHEN ISNULL(TipoCambioSAT,1)>1 THEN SUBTOTALSAT*(-1) * TipoCambioSAT ELSE SUBTOTALSAT*(-1) END'+CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + 'ELSE'+CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + '\tCASE WHEN ISNULL(TipoCambioSAT,0)> 1 THEN SUBTOTALSAT *TipoCambioSAT ELSE SUBTOTALSAT END'+CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + 'END,'+CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + 'TIPO_COMPROBANTE,RFCEMISOR, RAZONSOCIALEMISOR,RFCRECEPTOR, RAZONSOCIALRECEPTOR'+CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + 'FROM '+ @BOOKREPORTE + CHAR(13)");
                // REPORTE must equal TypeReport.VentasGlobales, with the range on FECHA_TIMBRADO;
                // the two date parameters match what LoadCFDISinVentasGlobales sends.
                query.AppendLine(string.Format("SET @SQL = @SQL + 'WHERE  NUM_DOC>0 AND REPORTE= {0} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0,'''+CONVERT(VARCHAR, @FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR, @FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.VentasGlobales)));
                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");
                query.AppendLine("UPDATE #TMP SET SubTotalSAT=0 , SubTotalSAT_MXN =0 WHERE ISNULL(CANCELADOSAT,0) =1");
                query.AppendLine("");

                query.AppendLine("SELECT * FROM #TMP");
                query.AppendLine("");
                query.AppendLine("DROP TABLE #TMP");

                return query.ToString();

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.GetStringCFDISinLayout: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Genera el query para realizar Vista Previa de Resumen de Conciliación
        /// </summary>
        /// <returns></returns>
        public string GetStringResumen()
        {
            try
            {
                StringBuilder query = new StringBuilder();

                // The batch fills one working table per category, folds each into #RESUMEN as
                // grouped detail rows tagged GRUPO 0 to 4, adds one summary row per group and a
                // grand-total row with ID 99, then computes each summary's share of the grand
                // total. It needs @FHAINI, @FHAFIN and @TIPOFECHA, the parameters
                // LoadResumenVentas sends; @TIPOFECHA affects only the conciliated group.
                query.AppendLine("DECLARE @BOOKREPORTE NVARCHAR(50)");
                query.AppendLine("DECLARE @SQL NVARCHAR(MAX)");
                query.AppendLine("DECLARE @GRUPO INT");
                // @ID is FLOAT because the summary rows carry fractional IDs such as 4.1, which
                // the percentage cursor reads back into it.
                query.AppendLine("DECLARE @ID FLOAT");
                query.AppendLine("DECLARE @TOTAL FLOAT");
                query.AppendLine("DECLARE @TOTALES FLOAT");
                query.AppendLine("DECLARE @PORCENTAJE FLOAT");
                query.AppendLine("");
                query.AppendLine("SET @BOOKREPORTE = (SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ =( SELECT TOP 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ='ReporteVentasDiarias' AND ESTATUS='A' ));");
                query.AppendLine("");
                // The working tables share the layout ID, TIPO, MONEDA, SUBTOTAL_USD,
                // SUBTOTAL_MXN, CANCELADO, with #LAYOUT_EXCLUIDOS adding TIPODOCUMENTO after TIPO;
                // each is filled by a dynamic INSERT without a column list, so the SELECT columns
                // must follow that order.
                query.AppendLine("CREATE TABLE #CONCILIACION_VENTAS_VS_SAT(ID INT,TIPO NVARCHAR(100),  MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT)");
                query.AppendLine("CREATE TABLE #LAYOUT_SIN_CFDI(ID INT,TIPO NVARCHAR(100), MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT)");
                query.AppendLine("CREATE TABLE #CFDI_SIN_LAYOUT(ID INT,TIPO NVARCHAR(100),MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT)");
                // #RESUMEN holds two kinds of rows: detail rows with TIPO, counts, amounts, DIV 0
                // and a GRUPO number, and summary rows with only ID, TOTALES, CONCEPTO and DIV 1,
                // whose GRUPO stays NULL. Its ID is FLOAT so a summary row can sit between
                // whole-number IDs.
                query.AppendLine("CREATE TABLE #RESUMEN(ID FLOAT ,TIPO NVARCHAR(100),TOTALREGISTROS INT, MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT,TOTALES FLOAT, PORCENTAJE FLOAT,CONCEPTO NVARCHAR(100),GRUPO INT,DIV BIT)");
                query.AppendLine("CREATE TABLE #RESUMEN_TMP(ID INT ,TIPO NVARCHAR(100),TIPODOCUMENTO NVARCHAR(50),TOTALREGISTROS INT, MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT)");
                query.AppendLine("CREATE TABLE #CFDI_GLOBALES_SIN_LAYOUT(ID INT,TIPO NVARCHAR(100),MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT)");
                query.AppendLine("CREATE TABLE #LAYOUT_EXCLUIDOS(ID INT,TIPO NVARCHAR(100),TIPODOCUMENTO NVARCHAR(50), MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT)");
                query.AppendLine("");

                query.AppendLine("/*Ventas conciliadas x moneda vigentes*/");
                query.AppendLine("SET @SQL= 'INSERT INTO #CONCILIACION_VENTAS_VS_SAT'+ CHAR(13)");
                // The label is built from MONEDASAT, so a USD document becomes 'VENTAS CONCILIADAS
                // (USD)'; the exact text matters because the renumbering near the end matches
                // labels literally. The USD amount is taken only when MONEDA is neither 'MXN' nor
                // 'MXP', otherwise 0, the MXN amount is always Imp_Venta_MXP_Tra, and the trailing
                // 0 fills CANCELADO.
                query.AppendLine("SET @SQL= @SQL + 'SELECT 1,''VENTAS CONCILIADAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDA<>''MXN'' AND MONEDA<>''MXP'' THEN Imp_Venta_USD_Tra ELSE 0 END,Imp_Venta_MXP_Tra,0'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");

                // As in the conciliation preview, @TIPOFECHA 0 filters FECHA_FACTURA and 1 filters
                // FECHA_TIMBRADO; this insert keeps documents not cancelled in SAT, with a NULL
                // flag counted as not cancelled.
                query.AppendLine("IF(@TIPOFECHA=0) BEGIN");
                query.AppendLine(string.Format("\tSET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0) = 0 AND REPORTE= {0} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)));
                query.AppendLine("END ELSE BEGIN");
                query.AppendLine("\tIF(@TIPOFECHA=1) BEGIN");
                query.AppendLine(string.Format("\tSET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0) = 0 AND REPORTE= {0} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)));
                query.AppendLine("\tEND");
                query.AppendLine("END");

                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");

                // The same query for cancelled documents: the label gains 'CANCELADAS', CANCELADO
                // is 1 and the filter takes CANCELADOSAT 1. Both inserts share one working table
                // and are told apart by TIPO and CANCELADO when grouped.
                query.AppendLine("/*Ventas conciliadas x moneda cancelados*/");
                query.AppendLine("SET @SQL= 'INSERT INTO #CONCILIACION_VENTAS_VS_SAT'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'SELECT 1,''VENTAS CONCILIADAS CANCELADAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDA<>''MXN'' AND MONEDA<>''MXP'' THEN Imp_Venta_USD_Tra ELSE 0 END,Imp_Venta_MXP_Tra,1'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");

                query.AppendLine("IF(@TIPOFECHA=0) BEGIN");
                query.AppendLine(string.Format("\tSET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0) = 1 AND REPORTE= {0} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)));
                query.AppendLine("END ELSE BEGIN");
                query.AppendLine("\tIF(@TIPOFECHA=1) BEGIN");
                query.AppendLine(string.Format("\tSET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0) = 1 AND REPORTE= {0} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)));
                query.AppendLine("\tEND");
                query.AppendLine("END");

                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");

                query.AppendLine("/*Insertando ventas conciliadas vigentes y cancelados*/");
                // Rows are grouped by ID, TIPO, MONEDA and CANCELADO, COUNT(TIPO) giving the
                // number of documents; three USD documents of 10, 20 and 30 become one row with
                // TOTALREGISTROS 3 and SUBTOTAL_USD 60. GRUPO 0 and DIV 0 mark them as conciliated
                // detail rows.
                query.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,GRUPO,DIV)");
                query.AppendLine("SELECT ID,TIPO,COUNT(TIPO),MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO,0,0 FROM #CONCILIACION_VENTAS_VS_SAT");
                query.AppendLine("GROUP BY ID,TIPO,MONEDA,CANCELADO");
                query.AppendLine("");
                // Summary row for group 0: ID 4.1, the group's summed MXN amount in TOTALES and
                // CONCEPTO 'Conciliado'. It is inserted with GRUPO NULL, so no later WHERE GRUPO =
                // n sum includes it, and once the renumbering gives the group's rows IDs 1 to 4 it
                // sorts right after them.
                query.AppendLine("INSERT INTO #RESUMEN (ID,TOTALES,CONCEPTO,DIV)");
                query.AppendLine("SELECT 4.1,SUM(SUBTOTAL_MXN),'Conciliado',1 FROM #RESUMEN WHERE GRUPO =0");
                query.AppendLine("");

                // Group 1 reuses the LayoutSinCFDI filter with its AND-before-OR precedence and
                // always filters on FECHA_FACTURA; here the label comes from MONEDA, not
                // MONEDASAT.
                query.AppendLine("/*Ventas no conciliadas*/");
                query.AppendLine("SET @SQL= 'INSERT INTO #LAYOUT_SIN_CFDI'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'SELECT 2,''VENTAS NO CONCILIADAS (''+MONEDA+'')'',MONEDA,CASE WHEN (MONEDA<>''MXN'' AND MONEDA<>''MXP'') THEN IMP_VENTA_USD_TRA ELSE 0 END,IMP_VENTA_MXP_TRA,0'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                query.AppendLine(string.Format("SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND REPORTE = {0} AND ((ISNULL(Folio_Fiscal,'''')<>'''' OR ISNULL(Uuid_Fiscal,'''')<>'''') OR (ISNULL(Folio_Fiscal,'''')='''' AND ISNULL(Uuid_Fiscal,'''')='''') AND ISNULL(TipoDocumento,'''')=''NA'') AND DATEADD(dd, DATEDIFF(dd, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.LayoutSinSAT)));
                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");

                query.AppendLine("/*Insertando ventas sin conciliar*/");
                query.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,GRUPO,DIV)");
                query.AppendLine("SELECT ID,TIPO,COUNT(TIPO),MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO,1,0 FROM #LAYOUT_SIN_CFDI");
                query.AppendLine("GROUP BY ID,TIPO,MONEDA,CANCELADO");
                query.AppendLine("");
                // Summary row 6.1 'Vtas no Conciliadas' sums group 1 and sorts after its rows once
                // they are renumbered 5 and 6.
                query.AppendLine("INSERT INTO #RESUMEN (ID,TOTALES,CONCEPTO,DIV)");
                query.AppendLine("SELECT 6.1,SUM(SUBTOTAL_MXN),'Vtas no Conciliadas',1 FROM #RESUMEN WHERE GRUPO =1");
                query.AppendLine("");

                // Group 2 takes LayoutSinSAT records whose TIPODOCUMENTO is one of four listed
                // values; the label uses the trimmed TIPODOCUMENTO, so each value gets its own
                // label such as 'VENTAS EXCLUIDAS (SWAPS)'. TIPODOCUMENTO precedes MONEDA in the
                // select to match #LAYOUT_EXCLUIDOS.
                query.AppendLine("/*Ventas no excluidas*/");
                query.AppendLine("SET @SQL= 'INSERT INTO #LAYOUT_EXCLUIDOS'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'SELECT 2,''VENTAS EXCLUIDAS (''+RTRIM(LTRIM(TIPODOCUMENTO))+'')'',TIPODOCUMENTO,MONEDA,CASE WHEN (MONEDA<>''MXN'' AND MONEDA<>''MXP'') THEN IMP_VENTA_USD_TRA ELSE 0 END,IMP_VENTA_MXP_TRA,0'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                query.AppendLine(string.Format("SET @SQL= @SQL + 'WHERE NUM_DOC >0 AND REPORTE = {0}'+CHAR(13)", Convert.ToInt32(CLS_Enums_Info.TypeReport.LayoutSinSAT)));
                query.AppendLine("SET @SQL = @SQL + 'AND (TIPODOCUMENTO=''COBERTURAS'' OR TIPODOCUMENTO=''INICIATIVAS'' OR TIPODOCUMENTO=''SWAPS'' OR TIPODOCUMENTO=''VARIABLES'')'");
                query.AppendLine("SET @SQL = @SQL + 'AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0,'''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");

                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");
                // Grouping passes through #RESUMEN_TMP because it keeps TIPODOCUMENTO in the GROUP
                // BY; the next insert copies the grouped rows into #RESUMEN without that column,
                // tagged GRUPO 2.
                query.AppendLine("/*Calculado ventas excluidas*/");
                query.AppendLine("INSERT INTO #RESUMEN_TMP (ID,TIPO,TOTALREGISTROS,TIPODOCUMENTO,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO)");
                query.AppendLine("SELECT ID,TIPO,COUNT(TIPO),TIPODOCUMENTO,MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO FROM #LAYOUT_EXCLUIDOS");
                query.AppendLine("GROUP BY ID,TIPO,TIPODOCUMENTO,MONEDA,CANCELADO");

                query.AppendLine("");
                query.AppendLine("/*Insertando ventas excluidas*/");
                query.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,GRUPO,DIV)");
                query.AppendLine("SELECT ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,2,0 FROM #RESUMEN_TMP");
                query.AppendLine("");
                // Summary row 10.1 'No Aplican' sums group 2 and follows its rows once they are
                // renumbered 7 to 10.
                query.AppendLine("INSERT INTO #RESUMEN (ID,TOTALES,CONCEPTO, DIV)");
                query.AppendLine("SELECT 10.1,SUM(SUBTOTAL_MXN),'No Aplican',1 FROM #RESUMEN WHERE GRUPO = 2");
                query.AppendLine("");

                // Group 3 reads SATSinLayout records by FECHA_TIMBRADO only; the USD column gets
                // SUBTOTALSAT when MONEDASAT is not 'MXN', and the MXN column gets the stored
                // SUBTOTALSAT_MXN.
                query.AppendLine("/*CFDI sin ventas conciliadas x moneda vigentes*/");
                query.AppendLine("SET @SQL= 'INSERT INTO #CFDI_SIN_LAYOUT'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'SELECT 3,''CFDI SIN VENTAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDASAT<>''MXN'' THEN SUBTOTALSAT ELSE 0 END,SUBTOTALSAT_MXN, 0'+CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                query.AppendLine(string.Format("SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0)=0 AND REPORTE= {0} AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.SATSinLayout)));
                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");

                query.AppendLine("/*CFDI sin ventas conciliadas x moneda cancelados*/");
                query.AppendLine("SET @SQL= 'INSERT INTO #CFDI_SIN_LAYOUT'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'SELECT 3,''CFDI SIN VENTAS CANCELADAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDASAT<>''MXN'' THEN SUBTOTALSAT ELSE 0 END,SUBTOTALSAT_MXN, 1'+CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                query.AppendLine(string.Format("SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0)=1 AND REPORTE= {0} AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.SATSinLayout)));
                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");

                // Negative amounts are flipped to positive, so a stored -150 is summed as 150;
                // each currency column is handled by its own update and positive values are left
                // as they are.
                query.AppendLine("UPDATE #CFDI_SIN_LAYOUT SET SUBTOTAL_MXN = SUBTOTAL_MXN *(-1) WHERE SUBTOTAL_MXN <0");
                query.AppendLine("UPDATE #CFDI_SIN_LAYOUT SET SUBTOTAL_USD = SUBTOTAL_USD *(-1) WHERE SUBTOTAL_USD <0");
                query.AppendLine("");

                query.AppendLine("/*Insertando CFIDI x moneda vigentes y cancelados*/");
                query.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,GRUPO,DIV)");
                query.AppendLine("SELECT ID,TIPO,COUNT(TIPO),MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO,3,0 FROM #CFDI_SIN_LAYOUT");
                query.AppendLine("GROUP BY ID,TIPO,MONEDA,CANCELADO");
                query.AppendLine("");
                // Summary row 14.1 'SAT sin Conciliar' sums group 3 and follows its rows once they
                // are renumbered 11 to 14.
                query.AppendLine("INSERT INTO #RESUMEN (ID,TOTALES,CONCEPTO,DIV)");
                query.AppendLine("SELECT 14.1,SUM(SUBTOTAL_MXN),'SAT sin Conciliar',1 FROM #RESUMEN WHERE GRUPO = 3");
                query.AppendLine("");

                // Group 4 repeats group 3 for VentasGlobales records with 'CFDI GLOBALES SIN
                // VENTAS' labels, flips negatives the same way and ends with summary row 18.1
                // after IDs 15 to 18.
                query.AppendLine("/*CFDI globales sin ventas conciliadas x moneda vigentes*/");
                query.AppendLine("SET @SQL= 'INSERT INTO #CFDI_GLOBALES_SIN_LAYOUT'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'SELECT 3,''CFDI GLOBALES SIN VENTAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDASAT<>''MXN'' THEN SUBTOTALSAT ELSE 0 END,SUBTOTALSAT_MXN, 0'+CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                query.AppendLine(string.Format("SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0)=0 AND REPORTE= {0} AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.VentasGlobales)));
                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");

                query.AppendLine("/*CFDI globales sin ventas conciliadas x moneda cancelados*/");
                query.AppendLine("SET @SQL= 'INSERT INTO #CFDI_GLOBALES_SIN_LAYOUT'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'SELECT 3,''CFDI GLOBALES SIN VENTAS CANCELADAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDASAT<>''MXN'' THEN SUBTOTALSAT ELSE 0 END,SUBTOTALSAT_MXN, 1'+CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                query.AppendLine(string.Format("SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0)=1 AND REPORTE= {0} AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.VentasGlobales)));
                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");

                query.AppendLine("UPDATE #CFDI_GLOBALES_SIN_LAYOUT SET SUBTOTAL_MXN = SUBTOTAL_MXN *(-1) WHERE SUBTOTAL_MXN <0");
                query.AppendLine("UPDATE #CFDI_GLOBALES_SIN_LAYOUT SET SUBTOTAL_USD = SUBTOTAL_USD *(-1) WHERE SUBTOTAL_USD <0");
                query.AppendLine("");

                query.AppendLine("/*Insertando CFDI globales sin conciliar*/");
                query.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,GRUPO,DIV)");
                query.AppendLine("SELECT ID,TIPO,COUNT(TIPO),MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO,4,0 FROM #CFDI_GLOBALES_SIN_LAYOUT");
                query.AppendLine("GROUP BY ID,TIPO,MONEDA,CANCELADO");
                query.AppendLine("");
                query.AppendLine("INSERT INTO #RESUMEN (ID,TOTALES,CONCEPTO,DIV)");
                query.AppendLine("SELECT 18.1,SUM(SUBTOTAL_MXN),'Vtas Globales sin Conciliar',1 FROM #RESUMEN WHERE GRUPO = 4");
                query.AppendLine("");
                // Detail rows are renumbered from their category ID (1, 2 or 3) to a display
                // position by exact label: 'VENTAS CONCILIADAS (USD)' becomes 3 and 'CFDI SIN
                // VENTAS (MXN)' becomes 11. A label not listed, such as one built from another
                // currency code, keeps its category ID; summary rows have NULL TIPO and are not
                // touched.
                query.AppendLine("UPDATE #RESUMEN SET ID=1 WHERE TIPO='VENTAS CONCILIADAS (MXN)' OR TIPO='CFDI SIN LAYOUT (MXN)'");
                query.AppendLine("UPDATE #RESUMEN SET ID=2 WHERE TIPO='VENTAS CONCILIADAS CANCELADAS (MXN)' OR TIPO='CFDI SIN LAYOUT (MXN)'");
                query.AppendLine("UPDATE #RESUMEN SET ID=3 WHERE TIPO='VENTAS CONCILIADAS (USD)'");
                query.AppendLine("UPDATE #RESUMEN SET ID=4 WHERE TIPO='VENTAS CONCILIADAS CANCELADAS (USD)'");
                query.AppendLine("UPDATE #RESUMEN SET ID=5 WHERE TIPO='VENTAS NO CONCILIADAS (MXP)' OR TIPO='VENTAS NO CONCILIADAS (MXN)'");
                query.AppendLine("UPDATE #RESUMEN SET ID=6 WHERE TIPO='VENTAS NO CONCILIADAS (USD)'");
                query.AppendLine("UPDATE #RESUMEN SET ID=7 WHERE TIPO='VENTAS EXCLUIDAS (COBERTURAS)'");
                query.AppendLine("UPDATE #RESUMEN SET ID=8 WHERE TIPO='VENTAS EXCLUIDAS (INICIATIVAS)'");
                query.AppendLine("UPDATE #RESUMEN SET ID=9 WHERE TIPO='VENTAS EXCLUIDAS (SWAPS)'");
                query.AppendLine("UPDATE #RESUMEN SET ID=10 WHERE TIPO='VENTAS EXCLUIDAS (VARIABLES)'");
                query.AppendLine("UPDATE #RESUMEN SET ID=11 WHERE TIPO='CFDI SIN VENTAS (MXP)' OR TIPO='CFDI SIN VENTAS (MXN)'");
                query.AppendLine("UPDATE #RESUMEN SET ID=12 WHERE TIPO='CFDI SIN VENTAS CANCELADAS (MXP)' OR TIPO='CFDI SIN VENTAS CANCELADAS (MXN)'");
                query.AppendLine("UPDATE #RESUMEN SET ID=13 WHERE TIPO='CFDI SIN VENTAS (USD)'");
                query.AppendLine("UPDATE #RESUMEN SET ID=14 WHERE TIPO='CFDI SIN VENTAS CANCELADAS (USD)'");
                query.AppendLine("UPDATE #RESUMEN SET ID=15 WHERE TIPO='CFDI GLOBALES SIN VENTAS (MXP)' OR TIPO='CFDI GLOBALES SIN VENTAS (MXN)'");
                query.AppendLine("UPDATE #RESUMEN SET ID=16 WHERE TIPO='CFDI GLOBALES SIN VENTAS CANCELADAS (MXP)' OR TIPO='CFDI GLOBALES SIN VENTAS CANCELADAS (MXN)'");
                query.AppendLine("UPDATE #RESUMEN SET ID=17 WHERE TIPO='CFDI GLOBALES SIN VENTAS (USD)'");
                query.AppendLine("UPDATE #RESUMEN SET ID=18 WHERE TIPO='CFDI GLOBALES SIN VENTAS CANCELADAS (USD)'");
                query.AppendLine("");
                // In row 99, SUBTOTAL_MXN sums the detail rows, because summary rows leave that
                // column NULL and SUM ignores NULLs, and TOTALES sums the five summary rows,
                // because detail rows leave TOTALES NULL. PORCENTAJE is set to 100 directly.
                query.AppendLine("INSERT INTO #RESUMEN (ID,SUBTOTAL_MXN,TOTALES,PORCENTAJE,DIV)");
                query.AppendLine("SELECT 99,SUM(SUBTOTAL_MXN),SUM(TOTALES),100,1 FROM #RESUMEN");
                query.AppendLine("");
                // @TOTAL takes the grand total from row 99 and is the divisor for every percentage
                // the cursor writes.
                query.AppendLine("SELECT @TOTAL = TOTALES FROM #RESUMEN WHERE ID=99");
                query.AppendLine("");
                // The cursor visits only the summary rows, those with TOTALES set, leaving out row
                // 99, and stores each one's share: with summaries of 600, 200, 100, 50 and 50,
                // @TOTAL is 1000 and row 4.1 gets 60. The UPDATE matches by ID, and each
                // fractional summary ID occurs once.
                query.AppendLine("DECLARE Cursor_SQL2 CURSOR LOCAL");
                query.AppendLine("FOR SELECT ID,TOTALES FROM #RESUMEN WHERE TOTALES IS NOT NULL AND ID <>99");
                query.AppendLine("OPEN Cursor_SQL2");
                query.AppendLine("FETCH Cursor_SQL2 INTO @ID,@TOTALES");
                query.AppendLine("WHILE @@FETCH_STATUS=0");
                query.AppendLine("BEGIN");
                query.AppendLine("");
                query.AppendLine("\tSET @PORCENTAJE = (@TOTALES*100)/@TOTAL;");
                query.AppendLine("\tUPDATE #RESUMEN SET PORCENTAJE= @PORCENTAJE WHERE ID= @ID");
                query.AppendLine("");
                query.AppendLine("\tFETCH Cursor_SQL2 INTO @ID,@TOTALES");
                query.AppendLine("END");
                query.AppendLine("CLOSE Cursor_SQL2");
                query.AppendLine("DEALLOCATE Cursor_SQL2");
                query.AppendLine("");

                // Sorting by ID then MONEDA lays out each group's renumbered rows followed by its
                // fractional summary row, with row 99 last.
                query.AppendLine("SELECT * FROM #RESUMEN ORDER BY ID,MONEDA");
                query.AppendLine("");
                // Every temporary table is dropped so the batch can run again on the same
                // connection without a CREATE TABLE clash.
                query.AppendLine("DROP TABLE #CONCILIACION_VENTAS_VS_SAT");
                query.AppendLine("DROP TABLE #LAYOUT_SIN_CFDI");
                query.AppendLine("DROP TABLE #CFDI_SIN_LAYOUT");
                query.AppendLine("DROP TABLE #RESUMEN");
                query.AppendLine("DROP TABLE #RESUMEN_TMP");
                query.AppendLine("DROP TABLE #CFDI_GLOBALES_SIN_LAYOUT");
                query.AppendLine("DROP TABLE #LAYOUT_EXCLUIDOS");
                return query.ToString();

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.GetStringResumen: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Genera el query para la vista previa del resumen de conciliacion
        /// </summary>
        /// <returns></returns>
        public string GetStringResumenDetallado()
        {
            try
            {
                StringBuilder query = new StringBuilder();

                // The detailed summary repeats the category queries of GetStringResumen, adds each
                // document's year and month, and pivots the monthly sums into one USD and one MXN
                // column per month in #RESUMENXANIOMES, followed by totals over the whole range.
                // It needs @FHAINI, @FHAFIN and @TIPOFECHA, the parameters LoadResumenVentasDet
                // sends.
                query.AppendLine("DECLARE @BOOKREPORTE NVARCHAR(50)");
                query.AppendLine("DECLARE @SQL NVARCHAR(MAX)");
                query.AppendLine("DECLARE @CONT INT");
                query.AppendLine("DECLARE @ANIO INT");
                query.AppendLine("DECLARE @MES NVARCHAR(50)");
                query.AppendLine("DECLARE @MESINT INT");
                query.AppendLine("DECLARE @CAMPOSFECHA NVARCHAR(MAX)");
                query.AppendLine("DECLARE @CAMPOMXN NVARCHAR(100)");
                query.AppendLine("DECLARE @CAMPOUSD NVARCHAR(100)");
                query.AppendLine("");
                // @CAMPOSFECHA collects the select list of the final query: it starts as ID and
                // TIPO and gains two columns per month inside the cursor.
                query.AppendLine("SET @CAMPOSFECHA ='ID, TIPO'");
                query.AppendLine("SET @CAMPOMXN =''");
                query.AppendLine("SET @CAMPOUSD =''");
                query.AppendLine("SET @CONT =1");
                query.AppendLine("");
                query.AppendLine("SET @BOOKREPORTE = (SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ =( SELECT TOP 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ='ReporteVentasDiarias' AND ESTATUS='A' ));");
                query.AppendLine("");
                query.AppendLine("CREATE TABLE #CONCILIACION_VENTAS_VS_SAT(ID INT,TIPO NVARCHAR(100),  MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT, ANIO INT,MES INT)");
                query.AppendLine("CREATE TABLE #LAYOUT_SIN_CFDI(ID INT,TIPO NVARCHAR(100), MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT, ANIO INT,MES INT)");
                query.AppendLine("CREATE TABLE #CFDI_SIN_LAYOUT(ID INT,TIPO NVARCHAR(100),MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT, ANIO INT,MES INT)");
                query.AppendLine("CREATE TABLE #CFDI_GLOBALES_SIN_LAYOUT(ID INT,TIPO NVARCHAR(100),MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT, ANIO INT,MES INT)");
                query.AppendLine("CREATE TABLE #LAYOUT_EXCLUIDOS(ID INT,TIPO NVARCHAR(100),TIPODOCUMENTO NVARCHAR(50), MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT, ANIO INT,MES INT)");
                query.AppendLine("CREATE TABLE #RESUMEN(ID INT ,TIPO NVARCHAR(100),TOTALREGISTROS INT, MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT, ANIO INT,MES INT)");
                query.AppendLine("CREATE TABLE #RESUMEN_TMP(ID INT ,TIPO NVARCHAR(100),TIPODOCUMENTO NVARCHAR(50),TOTALREGISTROS INT, MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT, ANIO INT,MES INT)");
                // #RESUMENXANIOMES starts with one row per ID, TIPO, MONEDA and CANCELADO holding
                // totals over all months; the month columns are added to it at run time.
                query.AppendLine("CREATE TABLE #RESUMENXANIOMES(ID INT ,TIPO NVARCHAR(100),MONEDA NVARCHAR(50),TOTALREGISTROS INT,ACUMULADO_USD FLOAT,ACUMULADO_MXN FLOAT, CANCELADO BIT)");
                // #MESES lists each year and month that occurs in #RESUMEN and is what the cursor
                // walks.
                query.AppendLine("CREATE TABLE #MESES(ANIO INT, MES INT)");
                query.AppendLine("");

                query.AppendLine("/*Ventas conciliadas x moneda vigentes*/");
                query.AppendLine("SET @SQL= 'INSERT INTO #CONCILIACION_VENTAS_VS_SAT'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'SELECT 1,''VENTAS CONCILIADAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                // The year and month come from the date the filter uses, FECHA_FACTURA for
                // @TIPOFECHA 0 and FECHA_TIMBRADO for 1; they follow CANCELADO in the select to
                // match the ANIO and MES columns at the end of the working table.
                query.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDA<>''MXN'' AND MONEDA<>''MXP'' THEN Imp_Venta_USD_Tra ELSE 0 END,Imp_Venta_MXP_Tra,0,'+ CHAR(13)");
                query.AppendLine("IF(@TIPOFECHA=0) BEGIN");
                query.AppendLine("\tSET @SQL= @SQL + 'YEAR(Fecha_Factura),MONTH(Fecha_Factura)'+ CHAR(13)");
                query.AppendLine("END ELSE BEGIN");
                query.AppendLine("\tIF (@TIPOFECHA=1) BEGIN");
                query.AppendLine("\t\tSET @SQL= @SQL + 'YEAR(FECHA_TIMBRADO),MONTH(FECHA_TIMBRADO)'+ CHAR(13)");
                query.AppendLine("\tEND");
                query.AppendLine("END");
                query.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");

                query.AppendLine("IF(@TIPOFECHA=0) BEGIN");
                query.AppendLine(string.Format("\tSET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0) = 0 AND REPORTE= {0} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)));
                query.AppendLine("END ELSE BEGIN");
                query.AppendLine("\tIF (@TIPOFECHA=1) BEGIN");
                query.AppendLine(string.Format("\t\tSET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0) = 0 AND REPORTE= {0} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)));
                query.AppendLine("\tEND");
                query.AppendLine("END");

                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");

                query.AppendLine("/*Ventas conciliadas x moneda cancelados*/");
                query.AppendLine("SET @SQL= 'INSERT INTO #CONCILIACION_VENTAS_VS_SAT'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'SELECT 1,''VENTAS CONCILIADAS CANCELADAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDA<>''MXN'' AND MONEDA<>''MXP'' THEN Imp_Venta_USD_Tra ELSE 0 END,Imp_Venta_MXP_Tra,1,'+ CHAR(13)");
                query.AppendLine("IF(@TIPOFECHA=0) BEGIN");
                query.AppendLine("\tSET @SQL= @SQL + 'YEAR(Fecha_Factura),MONTH(Fecha_Factura)'+ CHAR(13)");
                query.AppendLine("END ELSE BEGIN");
                query.AppendLine("\tIF (@TIPOFECHA=1) BEGIN");
                query.AppendLine("\t\tSET @SQL= @SQL + 'YEAR(FECHA_TIMBRADO),MONTH(FECHA_TIMBRADO)'+ CHAR(13)");
                query.AppendLine("\tEND");
                query.AppendLine("END");
                query.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                query.AppendLine("IF(@TIPOFECHA=0) BEGIN");
                query.AppendLine(string.Format("\tSET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0) = 1 AND REPORTE= {0} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)));
                query.AppendLine("END ELSE BEGIN");
                query.AppendLine("\tIF (@TIPOFECHA=1)BEGIN");
                query.AppendLine(string.Format("\tSET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0) = 1 AND REPORTE= {0} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)));
                query.AppendLine("\tEND");
                query.AppendLine("END");

                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");

                query.AppendLine("/*Insertando ventas conciliadas vigentes y cancelados*/");
                // Unlike GetStringResumen, grouping includes ANIO and MES, so a label spread over
                // three months yields three rows, and no GRUPO, DIV or summary rows are produced.
                query.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,ANIO,MES)");
                query.AppendLine("SELECT ID,TIPO,COUNT(TIPO),MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO,ANIO,MES FROM #CONCILIACION_VENTAS_VS_SAT");
                query.AppendLine("GROUP BY ID,TIPO,MONEDA,CANCELADO,ANIO,MES");
                query.AppendLine("");

                query.AppendLine("/*Ventas no conciliadas*/");
                query.AppendLine("SET @SQL= 'INSERT INTO #LAYOUT_SIN_CFDI'+ CHAR(13)");
                // Group 1 always takes year and month from Fecha_Factura, whatever @TIPOFECHA
                // holds, matching its FECHA_FACTURA filter.
                query.AppendLine("SET @SQL= @SQL + 'SELECT 2,''VENTAS NO CONCILIADAS (''+MONEDA+'')'',MONEDA,CASE WHEN (MONEDA<>''MXN'' AND MONEDA<>''MXP'') THEN IMP_VENTA_USD_TRA ELSE 0 END,IMP_VENTA_MXP_TRA,0,YEAR(Fecha_Factura),MONTH(Fecha_Factura)'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                query.AppendLine(string.Format("SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND REPORTE = {0} AND ((ISNULL(Folio_Fiscal,'''')<>'''' OR ISNULL(Uuid_Fiscal,'''')<>'''') OR (ISNULL(Folio_Fiscal,'''')='''' AND ISNULL(Uuid_Fiscal,'''')='''') AND ISNULL(TipoDocumento,'''')=''NA'') AND DATEADD(dd, DATEDIFF(dd, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.LayoutSinSAT)));
                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");

                query.AppendLine("/*Insertando ventas sin conciliar*/");
                query.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,ANIO,MES)");
                query.AppendLine("SELECT ID,TIPO,COUNT(TIPO),MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO,ANIO,MES FROM #LAYOUT_SIN_CFDI");
                query.AppendLine("GROUP BY ID,TIPO,MONEDA,CANCELADO,ANIO,MES");
                query.AppendLine("");

                query.AppendLine("/*Ventas excluidas*/");
                query.AppendLine("SET @SQL= 'INSERT INTO #LAYOUT_EXCLUIDOS'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'SELECT 2,''VENTAS EXCLUIDAS (''+RTRIM(LTRIM(TIPODOCUMENTO))+'')'',TIPODOCUMENTO,MONEDA,CASE WHEN (MONEDA<>''MXN'' AND MONEDA<>''MXP'') THEN IMP_VENTA_USD_TRA ELSE 0 END,IMP_VENTA_MXP_TRA,0,YEAR(Fecha_Factura),MONTH(Fecha_Factura)'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                query.AppendLine(string.Format("SET @SQL= @SQL + 'WHERE NUM_DOC >0 AND REPORTE = {0}'+CHAR(13)", Convert.ToInt32(CLS_Enums_Info.TypeReport.LayoutSinSAT)));
                query.AppendLine("SET @SQL = @SQL + 'AND (TIPODOCUMENTO=''COBERTURAS'' OR TIPODOCUMENTO=''INICIATIVAS'' OR TIPODOCUMENTO=''SWAPS'' OR TIPODOCUMENTO=''VARIABLES'')'");
                query.AppendLine("SET @SQL = @SQL + 'AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0,'''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");

                query.AppendLine("/*Calculado ventas excluidas*/");
                query.AppendLine("INSERT INTO #RESUMEN_TMP (ID,TIPO,TOTALREGISTROS,TIPODOCUMENTO,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,ANIO,MES)");
                query.AppendLine("SELECT ID,TIPO,COUNT(TIPO),TIPODOCUMENTO,MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO,ANIO,MES FROM #LAYOUT_EXCLUIDOS");
                query.AppendLine("GROUP BY ID,TIPO,TIPODOCUMENTO,MONEDA,CANCELADO,ANIO,MES");
                query.AppendLine("");

                query.AppendLine("/*Insertando ventas excluidas*/");
                query.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,ANIO,MES)");
                query.AppendLine("SELECT ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,ANIO,MES FROM #RESUMEN_TMP");
                query.AppendLine("");

                query.AppendLine("/*CFDI sin ventas conciliadas x moneda vigentes*/");
                query.AppendLine("SET @SQL= 'INSERT INTO #CFDI_SIN_LAYOUT'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'SELECT 3,''CFDI SIN VENTAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                // The SAT-only groups take year and month from FECHA_TIMBRADO, matching their
                // filter.
                query.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDASAT<>''MXN'' THEN SUBTOTALSAT ELSE 0 END,SUBTOTALSAT_MXN, 0,YEAR(FECHA_TIMBRADO),MONTH(FECHA_TIMBRADO)'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                query.AppendLine(string.Format("SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0)=0 AND REPORTE= {0} AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.SATSinLayout)));
                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");

                query.AppendLine("/*CFDI sin ventas conciliadas x moneda cancelados*/");
                query.AppendLine("SET @SQL= 'INSERT INTO #CFDI_SIN_LAYOUT'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'SELECT 3,''CFDI SIN VENTAS CANCELADAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDASAT<>''MXN'' THEN SUBTOTALSAT ELSE 0 END,SUBTOTALSAT_MXN, 1,YEAR(FECHA_TIMBRADO),MONTH(FECHA_TIMBRADO)'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                query.AppendLine(string.Format("SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0)=1 AND REPORTE= {0} AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.SATSinLayout)));
                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");

                query.AppendLine("UPDATE #CFDI_SIN_LAYOUT SET SUBTOTAL_MXN = SUBTOTAL_MXN *(-1) WHERE SUBTOTAL_MXN <0");
                query.AppendLine("UPDATE #CFDI_SIN_LAYOUT SET SUBTOTAL_USD = SUBTOTAL_USD *(-1) WHERE SUBTOTAL_USD <0");
                query.AppendLine("");

                query.AppendLine("/*Insertando CFIDI x moneda vegentes y cancelados*/");
                query.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,ANIO,MES)");
                query.AppendLine("SELECT ID,TIPO,COUNT(TIPO),MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO,ANIO,MES FROM #CFDI_SIN_LAYOUT");
                query.AppendLine("GROUP BY ID,TIPO,MONEDA,CANCELADO,ANIO,MES");
                query.AppendLine("");

                query.AppendLine("/*CFDI globales sin ventas conciliadas x moneda vigentes*/");
                query.AppendLine("SET @SQL= 'INSERT INTO #CFDI_GLOBALES_SIN_LAYOUT'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'SELECT 3,''CFDI GLOBALES SIN VENTAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDASAT<>''MXN'' THEN SUBTOTALSAT ELSE 0 END,SUBTOTALSAT_MXN, 0,YEAR(FECHA_TIMBRADO),MONTH(FECHA_TIMBRADO)'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                query.AppendLine(string.Format("SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0)=0 AND REPORTE= {0} AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.VentasGlobales)));
                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");

                query.AppendLine("/*CFDI globales sin ventas conciliadas x moneda cancelados*/");
                query.AppendLine("SET @SQL= 'INSERT INTO #CFDI_GLOBALES_SIN_LAYOUT'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'SELECT 3,''CFDI GLOBALES SIN VENTAS CANCELADAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDASAT<>''MXN'' THEN SUBTOTALSAT ELSE 0 END,SUBTOTALSAT_MXN, 1,YEAR(FECHA_TIMBRADO),MONTH(FECHA_TIMBRADO)'+ CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                query.AppendLine(string.Format("SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0)=1 AND REPORTE= {0} AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'", Convert.ToInt32(CLS_Enums_Info.TypeReport.VentasGlobales)));
                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");

                query.AppendLine("UPDATE #CFDI_GLOBALES_SIN_LAYOUT SET SUBTOTAL_MXN = SUBTOTAL_MXN *(-1) WHERE SUBTOTAL_MXN <0");
                query.AppendLine("UPDATE #CFDI_GLOBALES_SIN_LAYOUT SET SUBTOTAL_USD = SUBTOTAL_USD *(-1) WHERE SUBTOTAL_USD <0");
                query.AppendLine("");

                query.AppendLine("/*Insertando CFDI globales sin conciliar*/");
                query.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,ANIO,MES)");
                query.AppendLine("SELECT ID,TIPO,COUNT(TIPO),MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO,ANIO,MES FROM #CFDI_GLOBALES_SIN_LAYOUT");
                query.AppendLine("GROUP BY ID,TIPO,MONEDA,CANCELADO,ANIO,MES");
                query.AppendLine("");
                // Each distinct year-month pair enters #MESES once; the cursor reads them in year
                // then month order, so the month columns appear in calendar order.
                query.AppendLine("INSERT INTO #MESES");
                query.AppendLine("SELECT DISTINCT ANIO,MES FROM #RESUMEN ORDER BY ANIO,MES ASC");
                query.AppendLine("");
                // The totals per ID, TIPO, MONEDA and CANCELADO run across all months;
                // ACUMULADO_USD is summed only when MONEDA is neither 'MXP' nor 'MXN' and is 0
                // otherwise. A label with 200 MXN in one month and 300 in another gets
                // ACUMULADO_MXN 500.
                query.AppendLine("INSERT INTO #RESUMENXANIOMES (ID,TIPO,MONEDA, TOTALREGISTROS,ACUMULADO_USD,ACUMULADO_MXN,CANCELADO)");
                query.AppendLine("SELECT DISTINCT ID,TIPO,MONEDA,SUM(TOTALREGISTROS),");
                query.AppendLine("CASE WHEN (MONEDA<>'MXP' AND MONEDA<>'MXN') THEN SUM(SUBTOTAL_USD) ELSE SUM(0) END,SUM(SUBTOTAL_MXN), CANCELADO FROM #RESUMEN");
                query.AppendLine("GROUP BY ID,TIPO,MONEDA,CANCELADO");
                query.AppendLine("");

                // The cursor returns the year, the Spanish month name and the month number into
                // @ANIO, @MES and @MESINT; the name builds the column names and the number selects
                // the matching #RESUMEN rows.
                query.AppendLine("DECLARE #MESES CURSOR LOCAL");
                query.AppendLine("FOR SELECT ANIO,");
                query.AppendLine("CASE");
                query.AppendLine("\tWHEN MES=1 THEN 'ENERO' WHEN MES=2 THEN 'FEBRERO' WHEN MES=3 THEN 'MARZO' WHEN MES=4 THEN 'ABRIL' WHEN MES=5 THEN 'MAYO' WHEN MES=6 THEN 'JUNIO'");
                query.AppendLine("\tWHEN MES=7 THEN 'JULIO' WHEN MES=8 THEN 'AGOSTO' WHEN MES=9 THEN 'SEPTIEMBRE' WHEN MES=10 THEN 'OCTUBRE' WHEN MES=11 THEN 'NOVIEMBRE' WHEN MES=12 THEN 'DICIEMBRE' END,MES ");
                query.AppendLine("\tFROM #MESES  ORDER BY ANIO,MES ASC");
                query.AppendLine("OPEN #MESES FETCH NEXT FROM #MESES INTO @ANIO,@MES,@MESINT");
                query.AppendLine("WHILE @@FETCH_STATUS = 0 BEGIN");
                query.AppendLine("");
                // The names combine month name and year, so month 3 gives MARZO_<year>_USD and
                // MARZO_<year>_MXN. Because they exist only in variables, the ALTER TABLE and
                // UPDATE statements that use them have to be dynamic.
                query.AppendLine("\tSET @CAMPOUSD= CAST(@MES AS NVARCHAR(50))+'_'+CAST(@ANIO AS NVARCHAR(50))+'_USD'");
                query.AppendLine("\tSET @CAMPOMXN= CAST(@MES AS NVARCHAR(50))+'_'+CAST(@ANIO AS NVARCHAR(50))+'_MXN'");
                query.AppendLine("");
                // The column is added as a nullable FLOAT with a default; existing rows receive
                // NULL rather than 0 unless WITH VALUES is given, so rows with no data for the
                // month hold NULL until the ISNULL in the final select turns it into 0.
                query.AppendLine("\tSET @SQL='ALTER TABLE #RESUMENXANIOMES '+ CHAR(13)");
                query.AppendLine("\tSET @SQL= @SQL + 'ADD '+ @CAMPOUSD +' FLOAT DEFAULT 0' + CHAR(13)");
                query.AppendLine("\tEXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");
                query.AppendLine("\tSET @SQL='ALTER TABLE #RESUMENXANIOMES '+ CHAR(13)");
                query.AppendLine("\tSET @SQL= @SQL + 'ADD '+ @CAMPOMXN +' FLOAT DEFAULT 0'+ CHAR(13)");
                query.AppendLine("\tEXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");
                // Each row takes the month's amount from the #RESUMEN row with the same ID, TIPO,
                // CANCELADO and currency, NULL currencies matching each other, for this year and
                // month number. The join relies on both tables still holding the original category
                // IDs, which is why #RESUMENXANIOMES is renumbered only after the cursor.
                query.AppendLine("\tSET @SQL='UPDATE  R1 '+ CHAR(13)");
                query.AppendLine("\tSET @SQL= @SQL + 'SET R1.'+ @CAMPOUSD +'  = R2.SUBTOTAL_USD '+ CHAR(13)");
                query.AppendLine("\tSET @SQL= @SQL + 'FROM #RESUMENXANIOMES R1  '+ CHAR(13)");
                query.AppendLine("\tSET @SQL= @SQL + 'INNER JOIN #RESUMEN R2 ON R1.ID  = R2.ID AND R2.TIPO = R1.TIPO AND ISNULL(R2.MONEDA,'''') = ISNULL(R1.MONEDA,'''')'+ CHAR(13)");
                query.AppendLine("\tSET @SQL= @SQL + 'WHERE R2.CANCELADO= R1.CANCELADO AND R2.ANIO='+ CAST(@ANIO AS NVARCHAR(50)) +' AND R2.MES='+CAST(@MESINT AS NVARCHAR(50))+ CHAR(13)");
                query.AppendLine("\tEXECUTE SP_EXECUTESQL @SQL\t");
                query.AppendLine("");
                query.AppendLine("\tSET @SQL='UPDATE  R1 '+ CHAR(13)");
                query.AppendLine("\tSET @SQL= @SQL + 'SET R1.'+ @CAMPOMXN +' = R2.SUBTOTAL_MXN '+ CHAR(13)");
                query.AppendLine("\tSET @SQL= @SQL + 'FROM #RESUMENXANIOMES R1 '+ CHAR(13)");
                query.AppendLine("\tSET @SQL= @SQL + 'INNER JOIN #RESUMEN R2 ON R1.ID = R2.ID AND R2.TIPO = R1.TIPO AND ISNULL(R2.MONEDA,'''') = ISNULL(R1.MONEDA,'''')  '+ CHAR(13)");
                query.AppendLine("\tSET @SQL= @SQL + 'WHERE R2.CANCELADO= R1.CANCELADO AND R2.ANIO='+ CAST(@ANIO AS NVARCHAR(50)) +' AND R2.MES='+CAST(@MESINT AS NVARCHAR(50))+ CHAR(13)");
                query.AppendLine("\tEXECUTE SP_EXECUTESQL @SQL\t");
                query.AppendLine("");
                // @CAMPOSFECHA grows by two entries per month, each wrapped in ISNULL(...,0) and
                // aliased with its own name, so after two months it reads 'ID, TIPO,ISNULL(A,0) AS
                // A,ISNULL(B,0) AS B,ISNULL(C,0) AS C,ISNULL(D,0) AS D', where A to D stand for
                // the four month column names.
                query.AppendLine("\tSET @CAMPOSFECHA = @CAMPOSFECHA +',ISNULL('+  @CAMPOUSD + ',0) AS '+@CAMPOUSD+',ISNULL(' +@CAMPOMXN +',0) AS '+@CAMPOMXN");
                query.AppendLine("\tSET @CAMPOUSD= ''");
                query.AppendLine("\tSET @CAMPOMXN= ''");
                query.AppendLine("");
                query.AppendLine("FETCH NEXT FROM #MESES INTO @ANIO,@MES,@MESINT");
                query.AppendLine("END");

                query.AppendLine("CLOSE #MESES");
                query.AppendLine("DEALLOCATE #MESES");
                query.AppendLine("");
                // The label-to-position mapping is the same as in GetStringResumen, applied here
                // to the pivoted table only and after the month columns are filled.
                query.AppendLine("UPDATE #RESUMENXANIOMES SET ID=1 WHERE TIPO='VENTAS CONCILIADAS (MXN)' OR TIPO='CFDI SIN LAYOUT (MXN)'");
                query.AppendLine("UPDATE #RESUMENXANIOMES SET ID=2 WHERE TIPO='VENTAS CONCILIADAS CANCELADAS (MXN)' OR TIPO='CFDI SIN LAYOUT (MXN)'");
                query.AppendLine("UPDATE #RESUMENXANIOMES SET ID=3 WHERE TIPO='VENTAS CONCILIADAS (USD)'");
                query.AppendLine("UPDATE #RESUMENXANIOMES SET ID=4 WHERE TIPO='VENTAS CONCILIADAS CANCELADAS (USD)'");
                query.AppendLine("UPDATE #RESUMENXANIOMES SET ID=5 WHERE TIPO='VENTAS NO CONCILIADAS (MXP)' OR TIPO='VENTAS NO CONCILIADAS (MXN)'");
                query.AppendLine("UPDATE #RESUMENXANIOMES SET ID=6 WHERE TIPO='VENTAS NO CONCILIADAS (USD)'");
                query.AppendLine("UPDATE #RESUMENXANIOMES SET ID=7 WHERE TIPO='VENTAS EXCLUIDAS (COBERTURAS)'");
                query.AppendLine("UPDATE #RESUMENXANIOMES SET ID=8 WHERE TIPO='VENTAS EXCLUIDAS (INICIATIVAS)'");
                query.AppendLine("UPDATE #RESUMENXANIOMES SET ID=9 WHERE TIPO='VENTAS EXCLUIDAS (SWAPS)'");
                query.AppendLine("UPDATE #RESUMENXANIOMES SET ID=10 WHERE TIPO='VENTAS EXCLUIDAS (VARIABLES)'");
                query.AppendLine("UPDATE #RESUMENXANIOMES SET ID=11 WHERE TIPO='CFDI SIN VENTAS (MXP)' OR TIPO='CFDI SIN VENTAS (MXN)'");
                query.AppendLine("UPDATE #RESUMENXANIOMES SET ID=12 WHERE TIPO='CFDI SIN VENTAS CANCELADAS (MXP)' OR TIPO='CFDI SIN VENTAS CANCELADAS (MXN)'");
                query.AppendLine("UPDATE #RESUMENXANIOMES SET ID=13 WHERE TIPO='CFDI SIN VENTAS (USD)'");
                query.AppendLine("UPDATE #RESUMENXANIOMES SET ID=14 WHERE TIPO='CFDI SIN VENTAS CANCELADAS (USD)'");
                query.AppendLine("UPDATE #RESUMENXANIOMES SET ID=15 WHERE TIPO='CFDI GLOBALES SIN VENTAS (MXP)' OR TIPO='CFDI GLOBALES SIN VENTAS (MXN)'");
                query.AppendLine("UPDATE #RESUMENXANIOMES SET ID=16 WHERE TIPO='CFDI GLOBALES SIN VENTAS CANCELADAS (MXP)' OR TIPO='CFDI GLOBALES SIN VENTAS CANCELADAS (MXN)'");
                query.AppendLine("UPDATE #RESUMENXANIOMES SET ID=17 WHERE TIPO='CFDI GLOBALES SIN VENTAS (USD)'");
                query.AppendLine("UPDATE #RESUMENXANIOMES SET ID=18 WHERE TIPO='CFDI GLOBALES SIN VENTAS CANCELADAS (USD)'");
                query.AppendLine("");
                // The total columns follow the month columns, and the final select must run
                // dynamically because its column list exists only as text in @CAMPOSFECHA; rows
                // are ordered by the renumbered ID.
                query.AppendLine("SET @CAMPOSFECHA =@CAMPOSFECHA +',TOTALREGISTROS,ACUMULADO_USD,ACUMULADO_MXN, CANCELADO'");
                query.AppendLine("SET @SQL='SELECT '+@CAMPOSFECHA+' FROM #RESUMENXANIOMES ORDER BY ID'");
                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL\t");
                query.AppendLine("");
                query.AppendLine("DROP TABLE #CONCILIACION_VENTAS_VS_SAT");
                query.AppendLine("DROP TABLE #LAYOUT_SIN_CFDI");
                query.AppendLine("DROP TABLE #CFDI_SIN_LAYOUT");
                query.AppendLine("DROP TABLE #CFDI_GLOBALES_SIN_LAYOUT");
                query.AppendLine("DROP TABLE #LAYOUT_EXCLUIDOS");
                query.AppendLine("DROP TABLE #MESES");
                query.AppendLine("DROP TABLE #RESUMEN");
                query.AppendLine("DROP TABLE #RESUMEN_TMP");
                query.AppendLine("DROP TABLE #RESUMENXANIOMES");
                return query.ToString();

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.GetStringResumenDetallado: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Genera el query para la vista previa del reporte de Ventas Excluidas
        /// </summary>
        /// <returns></returns>
        public string GetStringLayoutExcluidos()
        {
            try
            {
                StringBuilder query = new StringBuilder();

                query.AppendLine("DECLARE @BOOKREPORTE NVARCHAR(50)");
                query.AppendLine("DECLARE @SQL NVARCHAR(MAX)");
                query.AppendLine("");
                query.AppendLine("SET @BOOKREPORTE = (SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ =( SELECT TOP 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ='ReporteVentasDiarias' AND ESTATUS='A' ));");
                query.AppendLine("");
                // Layout columns only, the same shape as GetStringLayoutSinCFDI, filled by
                // position from the SELECT below.
                query.AppendLine("CREATE TABLE #TMP (NOMBRE_ENTIDAD NVARCHAR (MAX), CUENTA NVARCHAR (50), RFC NVARCHAR (50), DEPOSITO_CLIENTE NVARCHAR (500), CLIENTE NVARCHAR (500), ID_CLIENTE NVARCHAR (50), ORDEN_VENTA NVARCHAR (50), FOLIO_FISCAL NVARCHAR (50), UUID_FISCAL NVARCHAR (50),");
                query.AppendLine("FACTURA NVARCHAR (100), RAZON_NC NVARCHAR (50), DESC_RAZON_NC NVARCHAR (500), PERIODO NVARCHAR (50), CVE_PLANTA NVARCHAR (50), MONEDA NVARCHAR (50), TC_FACTURA FLOAT, IMP_FACT_IMP FLOAT, IMP_VENTA_MXP_TRA FLOAT, IMP_VENTA_USD_TRA FLOAT, FOLIO NVARCHAR (50), SERIE NVARCHAR (50), FECHA_FACTURA DATETIME,REPORTE INT, TIPODOCUMENTO NVARCHAR(50),VENTA_GLOBAL NVARCHAR(2))");
                query.AppendLine("");
                query.AppendLine("SET @SQL = 'INSERT INTO #TMP'+ CHAR(13)");
                query.AppendLine("SET @SQL = @SQL +'SELECT NOMBRE_ENTIDAD, CUENTA, RFC,'+ CHAR(13)");
                query.AppendLine("SET @SQL = @SQL +'DEPOSITO_CLIENTE, CLIENTE, ID_CLIENTE, ORDEN_VENTA, FOLIO_FISCAL, UUID_FISCAL, FACTURA, RAZON_NC, DESC_RAZON_NC, PERIODO,CVE_PLANTA,'+ CHAR(13) ");
                query.AppendLine("SET @SQL = @SQL +'MONEDA, TC_FACTURA, IMP_FACT_IMP FLOAT, IMP_VENTA_MXP_TRA FLOAT, IMP_VENTA_USD_TRA, FOLIO, SERIE, FECHA_FACTURA,REPORTE, TIPODOCUMENTO,VENTA_GLOBAL'+ CHAR(13)");
                query.AppendLine("SET @SQL = @SQL + 'FROM ' +@BOOKREPORTE + CHAR(13) ");
                // Only LayoutSinSAT records whose TipoDocumento is one of the four listed values,
                // filtered on FECHA_FACTURA; these are the records the summary batches count as
                // excluded sales. It needs @FHAINI and @FHAFIN, as LoadVentasExcluidas sends.
                query.AppendLine(string.Format("SET @SQL = @SQL + 'WHERE  NUM_DOC>0 AND REPORTE ={0}'+ CHAR(13)", Convert.ToInt32(CLS_Enums_Info.TypeReport.LayoutSinSAT)));
                query.AppendLine("SET @SQL = @SQL + 'AND (TipoDocumento=''COBERTURAS'' OR TipoDocumento=''INICIATIVAS'' OR TipoDocumento=''SWAPS'' OR TipoDocumento=''VARIABLES'')'");
                query.AppendLine("SET @SQL = @SQL + 'AND DATEADD(dd, DATEDIFF(dd, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0,'''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");

                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");
                query.AppendLine("SELECT * FROM #TMP");
                query.AppendLine("");
                query.AppendLine("DROP TABLE #TMP");

                return query.ToString();

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.GetStringLayoutExcluidos: {0}", ex.Message));
            }
        }


        /// <summary>
        /// Genera el dataTable de El Layout Del Bloque Ventas vs Sat
        /// </summary>
        /// <param name="FHAINI"></param>
        /// <param name="FHAFIN"></param>
        /// <param name="TipoFecha">Tipo de la fecha elegida por el usuario</param>
        /// <param name="Procedure">Procedimiento</param>
        /// <returns></returns>
        public DataTable LoadVentasVSSAT(string FHAINI, string FHAFIN, CLS_Enums_Info.DateType TipoFecha, string Procedure)
        {
            try
            {
                // Each Load method packs its arguments into a Hashtable keyed by parameter name
                // and hands it, with the caller's procedure name, to
                // SqlHelper.GetTableFromStoredProcedure; the DataTable comes back unchanged, and
                // any failure is rethrown with the method's label before the message.
                System.Collections.Hashtable ht = new System.Collections.Hashtable();

                // The dates go through as the caller's strings, without parsing or checking here.
                ht.Add("@FHAINI", FHAINI);
                ht.Add("@FHAFIN", FHAFIN);
                // TipoFecha becomes its integer value, the number the generated batches test with
                // @TIPOFECHA=0 and @TIPOFECHA=1.
                ht.Add("@TIPOFECHA", Convert.ToInt32(TipoFecha));

                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, this.ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.LoadVentasVSSAT: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Genera el dataTable de Los Layout de Ventas Sin CFDI
        /// </summary>
        /// <param name="FHAINI"></param>
        /// <param name="FHAFIN"></param>
        /// <param name="Procedure">Procedimiento</param>
        /// <returns></returns>
        public DataTable LoadVentasSinCFDI(string FHAINI, string FHAFIN, string Procedure)
        {
            try
            {
                // No @TIPOFECHA is sent: the layout-without-CFDI batch always filters on
                // FECHA_FACTURA and reads only the two dates.
                System.Collections.Hashtable ht = new System.Collections.Hashtable();

                ht.Add("@FHAINI", FHAINI);
                ht.Add("@FHAFIN", FHAFIN);

                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, this.ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.LoadVentasSinCFDI: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Genera el dataTable de Los Layout de CFDI Sin Ventas
        /// </summary>
        /// <param name="FHAINI"></param>
        /// <param name="FHAFIN"></param>
        /// <param name="Procedure">Procedimiento</param>
        /// <returns></returns>
        public DataTable LoadCFDISinVentas(string FHAINI, string FHAFIN, string Procedure)
        {
            try
            {
                // Only the two dates are sent, since the CFDI-without-sales batch filters on
                // FECHA_TIMBRADO alone.
                System.Collections.Hashtable ht = new System.Collections.Hashtable();

                ht.Add("@FHAINI", FHAINI);
                ht.Add("@FHAFIN", FHAFIN);

                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, this.ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.LoadCFDISinVentas: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Genera el dataTable de Resumen Ventas
        /// </summary>
        /// <param name="FHAINI"></param>
        /// <param name="FHAFIN"></param>
        /// <param name="TipoFecha">Tipo de la fecha elegida por el usuario</param>
        /// <param name="Procedure">Procedimiento</param>
        /// <returns></returns>
        public DataTable LoadResumenVentas(string FHAINI, string FHAFIN, CLS_Enums_Info.DateType TipoFecha, string Procedure)
        {
            try
            {
                System.Collections.Hashtable ht = new System.Collections.Hashtable();

                ht.Add("@FHAINI", FHAINI);
                ht.Add("@FHAFIN", FHAFIN);
                // The three parameters are those the summary batch reads, where the date type
                // affects only the conciliated group.
                ht.Add("@TIPOFECHA", Convert.ToInt32(TipoFecha));

                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, this.ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.LoadResumenVentas: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Genera el dataTable de CFDI Sin Ventas Globales
        /// </summary>
        /// <param name="FHAINI"></param>
        /// <param name="FHAFIN"></param>
        /// <param name="Procedure">Procedimiento</param>
        /// <returns></returns>
        public DataTable LoadCFDISinVentasGlobales(string FHAINI, string FHAFIN, string Procedure)
        {
            try
            {
                // Only the two dates are sent, which is all the global-sales batch reads.
                System.Collections.Hashtable ht = new System.Collections.Hashtable();

                ht.Add("@FHAINI", FHAINI);
                ht.Add("@FHAFIN", FHAFIN);

                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, this.ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.LoadCFDISinVentas: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Genera el dataTable de Ventas Excluidas
        /// </summary>
        /// <param name="FHAINI"></param>
        /// <param name="FHAFIN"></param>
        /// <param name="Procedure">Procedimiento</param>
        /// <returns></returns>
        public DataTable LoadVentasExcluidas(string FHAINI, string FHAFIN, string Procedure)
        {
            try
            {
                // Only the two dates are sent, which is all the excluded-sales batch reads.
                System.Collections.Hashtable ht = new System.Collections.Hashtable();

                ht.Add("@FHAINI", FHAINI);
                ht.Add("@FHAFIN", FHAFIN);

                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, this.ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.LoadVentasSinCFDI: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Genera el dataTable de Resumen Ventas Detallado
        /// </summary>
        /// <param name="FHAINI"></param>
        /// <param name="FHAFIN"></param>
        /// <param name="TipoFecha">Tipo de la fecha elegida por el usuario</param>
        /// <param name="Procedure">Procedimiento</param>
        /// <returns></returns>
        public DataTable LoadResumenVentasDet(string FHAINI, string FHAFIN, CLS_Enums_Info.DateType TipoFecha, string Procedure)
        {
            try
            {
                System.Collections.Hashtable ht = new System.Collections.Hashtable();

                ht.Add("@FHAINI", FHAINI);
                ht.Add("@FHAFIN", FHAFIN);
                // The detailed summary also needs @TIPOFECHA, which chooses both its conciliated
                // filter and the date its year and month are taken from.
                ht.Add("@TIPOFECHA", Convert.ToInt32(TipoFecha));

                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, this.ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.LoadResumenVentas: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Genera el dataTable del Visor de Ingresos
        /// </summary>
        /// <param name="FHAINI"></param>
        /// <param name="FHAFIN"></param>
        /// <param name="Procedure">Procedimiento</param>
        /// <returns></returns>
        public DataTable LoadVisorIngresos(string FHAINI, string FHAFIN, string Procedure)
        {
            try
            {
                System.Collections.Hashtable ht = new System.Collections.Hashtable();

                // The keys here are @FHA_INIT and @FHA_END rather than @FHAINI and @FHAFIN, the
                // names the visor batches of this class use.
                ht.Add("@FHA_INIT", FHAINI);
                ht.Add("@FHA_END", FHAFIN);

                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, this.ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.LoadVisorIngresos: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene los valores del visor
        /// </summary>
        /// <param name="TypeCFDI">Tipo de CFDI</param>
        /// <param name="Origin">Origen</param>
        /// <param name="FHAINI">Fecha Inicial</param>
        /// <param name="FHAFIN">Fecha Final</param>
        /// <param name="Modulo">Modulo</param>
        /// <param name="Procedure">Procedimiento</param>
        /// <returns></returns>
        public DataTable GetVisorAuditaNET(CLS_Enums_Info.TypeCFDI TypeCFDI, CLS_Enums_Info.Origin Origin, string FHAINI, string FHAFIN, CLS_Enums_Info.Modulo Modulo, string Procedure)
        {
            try
            {
                System.Collections.Hashtable ht = new System.Collections.Hashtable();

                // @TIPO and @ORIGEN receive the enum member names from ToString, while @MODULO
                // receives the numeric value of Modulo; these five names are the ones
                // GetStringResumenVisorAuditaNET, GetStringResumenVentasMes and
                // GetStringFacturasXVentas pass on to their procedures.
                ht.Add("@TIPO", TypeCFDI.ToString());
                ht.Add("@ORIGEN", Origin.ToString());
                ht.Add("@FHA_INIT", FHAINI);
                ht.Add("@FHA_END", FHAFIN);
                ht.Add("@MODULO", Convert.ToInt32(Modulo));

                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, this.ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.GetVisorAuditaNET: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Genera el query del resumen visor Audita NET
        /// </summary>
        /// <returns></returns>
        public string GetStringResumenVisorAuditaNET()
        {
            try
            {
                StringBuilder query = new StringBuilder();

                // Errors inside the batch are caught, printed and raised again to the caller.
                query.AppendLine("BEGIN TRY");
                // INSERT ... EXEC without a column list fills #TMP by position, so its columns
                // must follow the order and types of the result set of
                // usp_RPT_RPT_VISOR_SAT_COMMON_2.
                query.AppendLine("	CREATE TABLE #TMP(MODULOSATELITE NVARCHAR(50), ID numeric (9, 0), ORIGEN NVARCHAR(50),TIPO NVARCHAR(50), RS NVARCHAR(MAX), RFC NVARCHAR(50),");
                query.AppendLine("	UUID NVARCHAR(50), MES NVARCHAR(50), ANIO INT,	FECHAFACTURACION DATETIME,FECHATIMBRADO DATETIME,SERIE NVARCHAR(50), MESFACTSORT NVARCHAR(50), CANCELADO BIT, ESTATUSCFDI NVARCHAR(50), TIPOCAMBIO FLOAT, IVA FLOAT, SUBTOTAL FLOAT,");
                query.AppendLine("	TOTAL FLOAT, DESCUENTO FLOAT, RET_ISR FLOAT, RET_IVA FLOAT, RET_IEPS FLOAT, TRAS_IVA FLOAT, TRAS_IEPS FLOAT)");
                query.AppendLine("	");
                query.AppendLine("	INSERT INTO #TMP");
                // The five placeholders are not declared in the batch, so they must arrive as
                // parameters with the names GetResumenAuditaNET sends.
                query.AppendLine("	EXEC usp_RPT_RPT_VISOR_SAT_COMMON_2 @TIPO, @ORIGEN, @FHA_INIT,@FHA_END, @MODULO,''");
                query.AppendLine("	");
                // Results are grouped per ANIO and MESFACTSORT, returned as EJERCICIO and PERIODO,
                // and sorted by those two columns.
                query.AppendLine("	SELECT ANIO AS EJERCICIO, MESFACTSORT AS PERIODO,");
                // Counts split on CANCELADO: VIGENTES counts 0, CANCELADOS counts 1 and a NULL
                // flag counts in neither, so CFDI_TOTAL is their sum rather than a row count. Two
                // current documents of 100 and 200 and one cancelled of 50 give VIGENTES 2,
                // CANCELADOS 1, CFDI_TOTAL 3 and SUBTOTAL 300.
                query.AppendLine("	SUM(CASE WHEN CANCELADO = 0 THEN 1 ELSE 0 END) AS VIGENTES,");
                query.AppendLine("	SUM(CASE WHEN CANCELADO = 1 THEN 1 ELSE 0 END) AS CANCELADOS,");
                query.AppendLine("	(SUM(CASE WHEN CANCELADO = 0 THEN 1 ELSE 0 END)+SUM(CASE WHEN CANCELADO = 1 THEN 1 ELSE 0 END)) AS CFDI_TOTAL,");
                // Each amount column sums only documents with CANCELADO 0; RET_TOTAL and
                // TRAS_TOTAL repeat the component sums because a SELECT cannot refer to aliases
                // defined in the same list.
                query.AppendLine("	SUM(CASE WHEN  CANCELADO = 0 THEN SUBTOTAL ELSE 0 END) AS SUBTOTAL,");
                query.AppendLine("	SUM(CASE WHEN  CANCELADO = 0 THEN DESCUENTO ELSE 0 END) AS DESCUENTO,");
                query.AppendLine("	SUM(CASE WHEN  CANCELADO = 0 THEN RET_ISR ELSE 0 END) AS RET_ISR,");
                query.AppendLine("	SUM(CASE WHEN  CANCELADO = 0 THEN RET_IVA ELSE 0 END) AS RET_IVA ,");
                query.AppendLine("	SUM(CASE WHEN  CANCELADO = 0 THEN RET_IEPS ELSE 0 END) AS RET_IEPS,");
                query.AppendLine("	(SUM(CASE WHEN  CANCELADO = 0 THEN RET_ISR ELSE 0 END) +");
                query.AppendLine("	SUM(CASE WHEN  CANCELADO = 0 THEN RET_IVA ELSE 0 END) +");
                query.AppendLine("	SUM(CASE WHEN  CANCELADO = 0 THEN RET_IEPS ELSE 0 END)) AS RET_TOTAL,");
                query.AppendLine("	SUM(CASE WHEN  CANCELADO = 0 THEN TRAS_IVA ELSE 0 END) AS TRAS_IVA, ");
                query.AppendLine("	SUM(CASE WHEN  CANCELADO = 0 THEN TRAS_IEPS ELSE 0 END) AS TRAS_IEPS,");
                query.AppendLine("	(SUM(CASE WHEN  CANCELADO = 0 THEN TRAS_IVA ELSE 0 END) +");
                query.AppendLine("	SUM(CASE WHEN  CANCELADO = 0 THEN TRAS_IEPS ELSE 0 END) ) AS TRAS_TOTAL");
                query.AppendLine("	FROM #TMP");
                query.AppendLine("	GROUP BY ANIO,MESFACTSORT");
                query.AppendLine("	ORDER BY EJERCICIO,PERIODO");
                query.AppendLine("	");
                query.AppendLine("	DROP TABLE #TMP");
                query.AppendLine("END TRY  ");
                // Severity 16 makes the re-raised message an error on the client side; without the
                // RAISERROR the TRY block would end the batch quietly. The message keeps the
                // original error number in parentheses before the text.
                query.AppendLine("BEGIN CATCH");
                query.AppendLine("PRINT('(' + CAST(ERROR_NUMBER() AS NVARCHAR) + ') ' + ERROR_MESSAGE())");
                query.AppendLine("DECLARE @ERRMSG NVARCHAR(4000)");
                query.AppendLine("SET @ERRMSG = '(' + CAST(ERROR_NUMBER() AS NVARCHAR) + ') ' + ERROR_MESSAGE()");
                query.AppendLine("RAISERROR(@ERRMSG, 16, 1)");
                query.AppendLine("END CATCH");

                return query.ToString();

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.GetStringResumenVisorAuditaNET: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene los valores de resumen visor Audita NET
        /// </summary>
        /// <param name="TypeCFDI">Tipo de CFDI</param>
        /// <param name="Origin">Origen</param>
        /// <param name="FHAINI">Fecha Inicial</param>
        /// <param name="FHAFIN">Fecha Final</param>
        /// <param name="Modulo">Modulo</param>
        /// <param name="Procedure">Procedimiento</param>
        /// <returns></returns>
        public DataTable GetResumenAuditaNET(CLS_Enums_Info.TypeCFDI TypeCFDI, CLS_Enums_Info.Origin Origin, string FHAINI, string FHAFIN, CLS_Enums_Info.Modulo Modulo, string Procedure)
        {
            try
            {
                System.Collections.Hashtable ht = new System.Collections.Hashtable();

                ht.Add("@TIPO", TypeCFDI.ToString());
                ht.Add("@ORIGEN", Origin.ToString());
                ht.Add("@FHA_INIT", FHAINI);
                ht.Add("@FHA_END", FHAFIN);
                ht.Add("@MODULO", Convert.ToInt32(Modulo));

                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, this.ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.GetResumenAuditaNET: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Genera el query para el resumen de ventas por mes
        /// </summary>
        /// <returns></returns>
        public string GetStringResumenVentasMes()
        {
            try
            {
                StringBuilder query = new StringBuilder();

                // The batch labels each document returned by usp_RPT_RPT_VISOR_SAT_COMMON_2 with a
                // reconciliation status found in the book by UUID, treats series 'CMVG' as global
                // sales with an open or closed status, then sums non-cancelled documents per year
                // and month. It needs @TIPO, @ORIGEN, @FHA_INIT, @FHA_END and @MODULO, the names
                // LoadResumenVentasMes sends.
                query.AppendLine("DECLARE @BOOKREPORTE NVARCHAR(50)");
                query.AppendLine("DECLARE @SQL NVARCHAR(MAX)");
                query.AppendLine("");
                // The description is written in upper case here, so it matches the BookName value
                // only under a case-insensitive collation.
                query.AppendLine("SET @BOOKREPORTE = (SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ =( SELECT TOP 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ='REPORTEVENTASDIARIAS' AND ESTATUS='A' ))");
                query.AppendLine("");
                query.AppendLine("CREATE TABLE #TMP(MODULOSATELITE NVARCHAR(50), ID numeric (9, 0), ORIGEN NVARCHAR(50),TIPO NVARCHAR(50), RS NVARCHAR(MAX), RFC NVARCHAR(50),");
                query.AppendLine("UUID NVARCHAR(50), MES NVARCHAR(50), ANIO INT,	FECHAFACTURACION DATETIME,FECHATIMBRADO DATETIME, SERIE NVARCHAR(50), MESFACTSORT NVARCHAR(50), CANCELADO BIT, ESTATUSCFDI NVARCHAR(50), TIPOCAMBIO FLOAT, IVA FLOAT, SUBTOTAL FLOAT,");
                query.AppendLine("TOTAL FLOAT, DESCUENTO FLOAT, RET_ISR FLOAT, RET_IVA FLOAT, RET_IEPS FLOAT, TRAS_IVA FLOAT, TRAS_IEPS FLOAT, ESTATUS_VENTA NVARCHAR(100))");
                // #TMPUUID holds one row per UUIDSAT and REPORTE from the book, with the earliest
                // sale date and the summed amount.
                query.AppendLine("CREATE TABLE #TMPUUID (UUID NVARCHAR(50), REPORTE INT, FECHAVENTA DATETIME, TOTAL FLOAT)");
                query.AppendLine("CREATE TABLE #RESUMEN (EJERCICIO INT, PERIODO NVARCHAR(50), SUBTOTALSAT FLOAT, DIFERENCIA FLOAT, CONCILIADOVISOR FLOAT,NOCONCILIADOVISOR FLOAT, VENTAGLOBALABIERTA FLOAT, VENTAGLOBALCERRADA FLOAT, TOTALGLOBALCONCILIADO FLOAT, TOTALGLOBALNOCONCILIADO FLOAT,TOTALES FLOAT, DIFERENCIATOTALESFLOAT FLOAT)");
                query.AppendLine("");

                query.AppendLine("SET @SQL = 'INSERT INTO #TMPUUID'+ CHAR(13)");
                // For 'INGRESO' documents stamped in the range, the book is grouped by UUIDSAT and
                // REPORTE, keeping MIN(FECHA_FACTURA) and SUM(Imp_Venta_MXP_Tra); two sales lines
                // of 400 and 600 with the same UUID and REPORTE become one row with TOTAL 1000.
                query.AppendLine("SET @SQL = @SQL +'SELECT DISTINCT UUIDSAT,REPORTE,MIN(FECHA_FACTURA),SUM(Imp_Venta_MXP_Tra)'+ CHAR(13)");
                query.AppendLine("SET @SQL = @SQL +'FROM '+@BOOKREPORTE + CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND Tipo_Comprobante =''INGRESO'' AND  DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHA_INIT,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHA_END,121)+'''), 0)'");
                query.AppendLine("SET @SQL= @SQL + 'GROUP BY UUIDSAT,REPORTE'");
                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");

                // The column list leaves out ESTATUS_VENTA, which the updates fill later, and the
                // procedure's result set must supply the listed columns in this order.
                query.AppendLine("INSERT INTO #TMP(MODULOSATELITE, ID, ORIGEN, TIPO, RS, RFC, UUID, MES, ANIO, FECHAFACTURACION,FECHATIMBRADO,SERIE, MESFACTSORT, CANCELADO, ESTATUSCFDI, TIPOCAMBIO, IVA, SUBTOTAL, TOTAL, DESCUENTO, RET_ISR, RET_IVA, RET_IEPS, TRAS_IVA, TRAS_IEPS)");
                query.AppendLine("EXEC usp_RPT_RPT_VISOR_SAT_COMMON_2 @TIPO, @ORIGEN, @FHA_INIT,@FHA_END, @MODULO,''");
                query.AppendLine("");
                query.AppendLine("ALTER TABLE #TMP ADD VENTA_GLOBAL BIT");
                query.AppendLine("ALTER TABLE #TMP ADD ESTATUS_VENTA_GLOBAL NVARCHAR(50)");
                query.AppendLine("ALTER TABLE #TMP ADD TOTAL_VENTA_GLOBAL FLOAT");
                query.AppendLine("ALTER TABLE #TMP ADD DIFERENCIA_VENTA_GLOBAL FLOAT");
                query.AppendLine("ALTER TABLE #TMP ADD CONCILIADO BIT");
                query.AppendLine("");
                // Each document gets the book total of its UUID. Both sides are cast to COLLATE
                // DATABASE_DEFAULT so the comparison does not fail with a collation conflict, and
                // a UUID with no book row keeps TOTAL_VENTA_GLOBAL NULL.
                query.AppendLine("UPDATE T1 SET TOTAL_VENTA_GLOBAL= T2.TOTAL FROM  #TMP T1");
                query.AppendLine("INNER JOIN #TMPUUID T2 ON T1.UUID COLLATE DATABASE_DEFAULT = T2.UUID COLLATE DATABASE_DEFAULT ");
                query.AppendLine("");
                // VENTA_GLOBAL is 1 for series 'CMVG' and 0 for any other series, NULL included,
                // so every row ends with 0 or 1 and the not-found fallbacks below cover all rows.
                // DIFERENCIA_VENTA_GLOBAL starts at 0 so non-global rows add nothing when it is
                // summed.
                query.AppendLine("UPDATE #TMP SET VENTA_GLOBAL=CASE WHEN SERIE='CMVG' THEN 1 ELSE 0 END, DIFERENCIA_VENTA_GLOBAL=0");
                query.AppendLine("");
                // For global rows, SUBTOTAL minus the book total decides the status: 0 to 10
                // inclusive is 'CERRADO', anything else 'ABIERTO'. 1005 against 1000 gives 5 and
                // 'CERRADO', 1015 gives 15 and 'ABIERTO', and 995 gives -5 and 'ABIERTO'. The
                // stored difference uses no ISNULL, so it stays NULL when no book total exists
                // until the update further down replaces it.
                query.AppendLine("UPDATE #TMP SET ESTATUS_VENTA_GLOBAL= CASE WHEN ((SUBTOTAL - ISNULL(TOTAL_VENTA_GLOBAL,0)) >=0 AND (SUBTOTAL - ISNULL(TOTAL_VENTA_GLOBAL,0))<=10) THEN 'CERRADO' ELSE 'ABIERTO' END, DIFERENCIA_VENTA_GLOBAL=(SUBTOTAL - TOTAL_VENTA_GLOBAL) WHERE VENTA_GLOBAL=1");
                query.AppendLine("");
                // REPORTE 1 marks the document conciliated, as a plain or global sale by
                // VENTA_GLOBAL, and is the only step that sets CONCILIADO to 1. The status updates
                // run in sequence, so a UUID present under several REPORTE values keeps the status
                // of the last step that matches it.
                query.AppendLine("UPDATE T1 SET T1.ESTATUS_VENTA = CASE WHEN T1.VENTA_GLOBAL = 0 THEN 'VENTA CONCILIADO' ELSE 'VENTA GLOBAL CONCILIADO'END, T1.CONCILIADO=1");
                query.AppendLine("FROM  #TMP T1");
                query.AppendLine("INNER JOIN #TMPUUID T2 ON T1.UUID COLLATE DATABASE_DEFAULT = T2.UUID COLLATE DATABASE_DEFAULT ");
                query.AppendLine("WHERE T2.REPORTE =1");
                query.AppendLine("");
                // REPORTE 3 gives 'VENTA NO CONCILIADO' and REPORTE 4 'VENTA GLOBAL NO
                // CONCILIADO', both with CONCILIADO 0 and regardless of VENTA_GLOBAL.
                query.AppendLine("UPDATE T1 SET T1.ESTATUS_VENTA = 'VENTA NO CONCILIADO', T1.CONCILIADO=0");
                query.AppendLine("FROM  #TMP T1");
                query.AppendLine("INNER JOIN #TMPUUID T2 ON T1.UUID COLLATE DATABASE_DEFAULT = T2.UUID COLLATE DATABASE_DEFAULT ");
                query.AppendLine("WHERE T2.REPORTE = 3");
                query.AppendLine("");
                query.AppendLine("UPDATE T1 SET T1.ESTATUS_VENTA = 'VENTA GLOBAL NO CONCILIADO', T1.CONCILIADO=0");
                query.AppendLine("FROM  #TMP T1");
                query.AppendLine("INNER JOIN #TMPUUID T2 ON T1.UUID COLLATE DATABASE_DEFAULT = T2.UUID COLLATE DATABASE_DEFAULT ");
                query.AppendLine("WHERE T2.REPORTE = 4");
                query.AppendLine("");
                // Documents still without a status had no UUID match under REPORTE 1, 3 or 4 and
                // are marked not found, split by VENTA_GLOBAL; after these two updates every row
                // has a status and a CONCILIADO value.
                query.AppendLine("UPDATE T1 SET T1.ESTATUS_VENTA = 'VENTA NO ENCONTRADA', T1.CONCILIADO=0");
                query.AppendLine("FROM  #TMP T1");
                query.AppendLine("WHERE ISNULL(T1.ESTATUS_VENTA,'')='' AND VENTA_GLOBAL =0");
                query.AppendLine("");
                query.AppendLine("UPDATE T1 SET T1.ESTATUS_VENTA = 'VENTA GLOBAL NO ENCONTRADA',  T1.CONCILIADO=0");
                query.AppendLine("FROM  #TMP T1");
                query.AppendLine("WHERE ISNULL(T1.ESTATUS_VENTA,'')='' AND VENTA_GLOBAL =1");
                query.AppendLine("");
                // Global rows with no book total, or a total of 0, get total 0 and a difference
                // equal to their subtotal, replacing the NULL left above; a global document of 500
                // with no sales counts a difference of 500 and is 'ABIERTO'.
                query.AppendLine("UPDATE #TMP SET TOTAL_VENTA_GLOBAL=0, DIFERENCIA_VENTA_GLOBAL = SUBTOTAL WHERE ISNULL(TOTAL_VENTA_GLOBAL,0)=0 AND VENTA_GLOBAL=1");
                query.AppendLine("");
                // Month names gain a two-digit prefix so that sorting PERIODO as text follows the
                // calendar, putting '(02) Febrero' before '(10) Octubre'. A MES value outside the
                // twelve names becomes NULL, since the CASE has no ELSE.
                query.AppendLine("UPDATE #TMP SET MES =");
                query.AppendLine("CASE WHEN MES= 'Enero' THEN '(01) Enero' ");
                query.AppendLine("	 WHEN MES= 'Febrero' THEN '(02) Febrero' ");
                query.AppendLine("	 WHEN MES= 'Marzo' THEN '(03) Marzo' ");
                query.AppendLine("	 WHEN MES= 'Abril' THEN '(04) Abril'");
                query.AppendLine("	 WHEN MES= 'Mayo' THEN '(05) Mayo'");
                query.AppendLine("	 WHEN MES= 'Junio' THEN '(06) Junio'");
                query.AppendLine("	 WHEN MES= 'Julio' THEN '(07) Julio' ");
                query.AppendLine("	 WHEN MES= 'Agosto' THEN '(08) Agosto'");
                query.AppendLine("	 WHEN MES= 'Septiembre' THEN '(09) Septiembre' ");
                query.AppendLine("	 WHEN MES= 'Octubre' THEN '(10) Octubre'");
                query.AppendLine("	 WHEN MES= 'Noviembre' THEN '(11) Noviembre' ");
                query.AppendLine("	 WHEN MES= 'Diciembre' THEN '(12) Diciembre' END ");
                query.AppendLine("");
                // #RESUMEN is filled by position, one row per year and month, from documents not
                // cancelled (NULL counts as not cancelled). CONCILIADOVISOR, NOCONCILIADOVISOR,
                // TOTALGLOBALCONCILIADO and TOTALGLOBALNOCONCILIADO split the rows by VENTA_GLOBAL
                // and CONCILIADO, while VENTAGLOBALABIERTA and VENTAGLOBALCERRADA split the global
                // rows a second way, by closing status. ISNULL turns an empty bucket into 0.
                query.AppendLine("INSERT INTO #RESUMEN");
                query.AppendLine("SELECT ANIO,MES, SUM(SUBTOTAL) AS [SUBTOTAL PORTAL SAT], SUM (DIFERENCIA_VENTA_GLOBAL),");
                query.AppendLine("ISNULL(SUM( CASE WHEN CONCILIADO=1 AND VENTA_GLOBAL= 0 THEN SUBTOTAL END ),0),");
                query.AppendLine("ISNULL(SUM( CASE WHEN CONCILIADO=0 AND VENTA_GLOBAL= 0 THEN SUBTOTAL END ),0),");
                query.AppendLine("ISNULL(SUM(CASE WHEN VENTA_GLOBAL= 1 AND ISNULL(ESTATUS_VENTA_GLOBAL,'') = 'ABIERTO' THEN SUBTOTAL END),0),");
                query.AppendLine("ISNULL(SUM(CASE WHEN VENTA_GLOBAL= 1 AND ISNULL(ESTATUS_VENTA_GLOBAL,'') = 'CERRADO' THEN SUBTOTAL END),0),");
                query.AppendLine("ISNULL(SUM(CASE WHEN VENTA_GLOBAL= 1 AND CONCILIADO=1 THEN SUBTOTAL END),0),");
                query.AppendLine("ISNULL(SUM(CASE WHEN VENTA_GLOBAL= 1 AND CONCILIADO=0 THEN SUBTOTAL END),0),");
                query.AppendLine("0 AS TOTALES, 0 FROM #TMP WHERE isnull(CANCELADO,0) = 0");
                query.AppendLine("GROUP BY ANIO,MES");
                query.AppendLine("");
                // TOTALES adds the four conciliated and not-conciliated buckets and leaves out the
                // open/closed pair, which would count the global rows a second time.
                // DIFERENCIATOTALESFLOAT is the SAT subtotal minus TOTALES: buckets of 700, 100,
                // 150 and 50 against a subtotal of 1000 give 0.
                query.AppendLine("UPDATE #RESUMEN SET TOTALES =ISNULL(CONCILIADOVISOR,0)+ISNULL(NOCONCILIADOVISOR,0)+ISNULL(TOTALGLOBALCONCILIADO,0)+ISNULL(TOTALGLOBALNOCONCILIADO,0)");
                query.AppendLine("UPDATE #RESUMEN SET DIFERENCIATOTALESFLOAT  = ISNULL(SUBTOTALSAT-TOTALES,0)");
                query.AppendLine("");
                // DIFERENCIATOTALES is the same difference as decimal(12,6), rounded to six
                // decimals; that type holds magnitudes below one million, and a larger difference
                // raises an arithmetic overflow error.
                query.AppendLine("SELECT *, CONVERT(decimal(12,6),DIFERENCIATOTALESFLOAT) AS DIFERENCIATOTALES FROM #RESUMEN ORDER BY EJERCICIO,PERIODO ");
                query.AppendLine("");
                query.AppendLine("DROP TABLE #TMP");
                query.AppendLine("DROP TABLE #TMPUUID");
                query.AppendLine("DROP TABLE #RESUMEN");

                return query.ToString();

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.GetStringResumenVentasMes: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene los valores de resumen de ventas x mes
        /// </summary>
        /// <param name="TypeCFDI">Tipo de CFDI</param>
        /// <param name="Origin">Origen</param>
        /// <param name="FHAINI">Fecha Inicial</param>
        /// <param name="FHAFIN">Fecha Final</param>
        /// <param name="Modulo">Modulo</param>
        /// <param name="Procedure">Procedimiento</param>
        /// <returns></returns>
        public DataTable LoadResumenVentasMes(CLS_Enums_Info.TypeCFDI TypeCFDI, CLS_Enums_Info.Origin Origin, string FHAINI, string FHAFIN, CLS_Enums_Info.Modulo Modulo, string Procedure)
        {
            try
            {
                System.Collections.Hashtable ht = new System.Collections.Hashtable();

                ht.Add("@TIPO", TypeCFDI.ToString());
                ht.Add("@ORIGEN", Origin.ToString());
                ht.Add("@FHA_INIT", FHAINI);
                ht.Add("@FHA_END", FHAFIN);
                ht.Add("@MODULO", Convert.ToInt32(Modulo));

                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, this.ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.LoadResumenVentasMes: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Genera el query de facturas por ventas
        /// </summary>
        /// <returns></returns>
        public string GetStringFacturasXVentas()
        {
            try
            {
                StringBuilder query = new StringBuilder();

                // Lists each document returned by usp_RPT_RPT_VISOR_SAT_MASK with a sales status
                // found in the book by UUID, like GetStringResumenVentasMes but without
                // global-sale handling or totals; it reads the same five parameters.
                query.AppendLine("DECLARE @BOOKREPORTE NVARCHAR(50)");

                query.AppendLine("DECLARE @SQL NVARCHAR(MAX)");
                query.AppendLine("");
                query.AppendLine("SET @BOOKREPORTE = (SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ =( SELECT TOP 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ='REPORTEVENTASDIARIAS' AND ESTATUS='A' ));");
                query.AppendLine("");
                query.AppendLine("CREATE TABLE #TMP(MODULOSATELITE NVARCHAR(50), ID numeric (9, 0), ORIGEN NVARCHAR(50),TIPO NVARCHAR(50), RS NVARCHAR(MAX), RFC NVARCHAR(50),");
                query.AppendLine("UUID NVARCHAR(50), MES NVARCHAR(50), ANIO INT,	FECHAFACTURACION DATETIME,	MESFACTSORT NVARCHAR(50), CANCELADO BIT, ESTATUSCFDI NVARCHAR(50), TIPOCAMBIO FLOAT, IVA FLOAT, SUBTOTAL FLOAT,");
                query.AppendLine("TOTAL FLOAT, DESCUENTO FLOAT, RET_ISR FLOAT, RET_IVA FLOAT, RET_IEPS FLOAT, TRAS_IVA FLOAT, TRAS_IEPS FLOAT, ESTATUS_VENTA NVARCHAR(100))");
                // Here #TMPUUID keeps only the distinct UUIDSAT and REPORTE pairs, since no
                // amounts are needed.
                query.AppendLine("CREATE TABLE #TMPUUID (UUID NVARCHAR(50), REPORTE INT)");
                query.AppendLine("");
                query.AppendLine("");
                query.AppendLine("SET @SQL = 'INSERT INTO #TMPUUID'+ CHAR(13)");
                query.AppendLine("SET @SQL = @SQL +'SELECT DISTINCT UUIDSAT,Reporte'+ CHAR(13)");
                query.AppendLine("SET @SQL = @SQL +'FROM '+@BOOKREPORTE + CHAR(13)");
                query.AppendLine("SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND Tipo_Comprobante =''INGRESO'' AND  DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHA_INIT,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHA_END,121)+'''), 0)'");
                query.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                query.AppendLine("");
                // #TMP has no FECHATIMBRADO or SERIE column in this batch, so this column list
                // differs from the one in GetStringResumenVentasMes.
                query.AppendLine("INSERT INTO #TMP(MODULOSATELITE, ID, ORIGEN, TIPO, RS, RFC, UUID, MES, ANIO, FECHAFACTURACION, MESFACTSORT, CANCELADO, ESTATUSCFDI, TIPOCAMBIO, IVA, SUBTOTAL, TOTAL, DESCUENTO, RET_ISR, RET_IVA, RET_IEPS, TRAS_IVA, TRAS_IEPS)");
                query.AppendLine("EXEC usp_RPT_RPT_VISOR_SAT_MASK @TIPO, @ORIGEN, @FHA_INIT,@FHA_END, @MODULO");
                query.AppendLine("");
                // The status updates run for REPORTE 1, 3 and 4 in that order, so a later match
                // overwrites an earlier one for the same UUID; collation is forced on both sides
                // of each join.
                query.AppendLine("UPDATE T1 SET T1.ESTATUS_VENTA = 'VENTA CONCILIADO'");
                query.AppendLine("FROM  #TMP T1");
                query.AppendLine("INNER JOIN #TMPUUID T2 ON T1.UUID COLLATE DATABASE_DEFAULT = T2.UUID COLLATE DATABASE_DEFAULT ");
                query.AppendLine("WHERE T2.REPORTE =1");
                query.AppendLine("");
                query.AppendLine("UPDATE T1 SET T1.ESTATUS_VENTA = 'VENTA NO CONCILIADO'");
                query.AppendLine("FROM  #TMP T1");
                query.AppendLine("INNER JOIN #TMPUUID T2 ON T1.UUID COLLATE DATABASE_DEFAULT = T2.UUID COLLATE DATABASE_DEFAULT ");
                query.AppendLine("WHERE T2.REPORTE = 3");
                query.AppendLine("");
                query.AppendLine("UPDATE T1 SET T1.ESTATUS_VENTA = 'VENTA GLOBAL NO CONCILIADO'");
                query.AppendLine("FROM  #TMP T1");
                query.AppendLine("INNER JOIN #TMPUUID T2 ON T1.UUID COLLATE DATABASE_DEFAULT = T2.UUID COLLATE DATABASE_DEFAULT ");
                query.AppendLine("WHERE T2.REPORTE = 4");
                query.AppendLine("");
                // Every document still without a status becomes 'VENTA NO ENCONTRADA', with no
                // split by global sale.
                query.AppendLine("UPDATE T1 SET T1.ESTATUS_VENTA = 'VENTA NO ENCONTRADA'");
                query.AppendLine("FROM  #TMP T1");
                query.AppendLine("WHERE ISNULL(T1.ESTATUS_VENTA,'')=''");
                query.AppendLine("");
                // MES is sorted here as plain text, without the numbered prefix
                // GetStringResumenVentasMes adds.
                query.AppendLine("SELECT * FROM #TMP");
                query.AppendLine("ORDER BY ANIO,MES");
                query.AppendLine("");
                query.AppendLine("DROP TABLE #TMP");
                query.AppendLine("DROP TABLE #TMPUUID");

                return query.ToString();

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_ReporteVentasDiarias_DAL.GetStringFacturasXVentas: {0}", ex.Message));
            }
        }
        #endregion

    }
}
