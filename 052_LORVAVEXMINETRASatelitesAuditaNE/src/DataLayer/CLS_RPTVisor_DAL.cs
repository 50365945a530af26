/*
 * Reads, writes and reports on the rows of the "ReporteVentasDiarias" book, whose physical header
 * table is looked up through CLS_MAESTRA when an instance is built. The constructor takes the
 * global system connection string and the resolved table name; the public GetEntityObject, Insert,
 * Update and Delete all check HeaderTableName and give back null or 0 without touching the
 * database while it is empty. Insert and Update turn a CLS_RPTVisor_Info into a list of column
 * name, text value and type tag for the book functions, and the private GetEntityObject maps a
 * DataRow back into that entity. Most GetString* methods do no database work: they return T-SQL
 * batch text that finds the book table at run time, fills temporary tables through dynamic SQL
 * filtered on NUM_DOC>0, a REPORTE value and a date range, selects the result and drops the
 * tables. The Load* and Get*AuditaNET methods run a stored procedure named by the caller with date
 * and option parameters through SqlHelper and return its DataTable.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using System.Linq;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_Enums_Info;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Instances carry the state the other members depend on: a connection string and the header
    /// table name, both set once in the constructor. Both are public and can be overwritten
    /// afterwards, and HeaderTableName is what turns the record methods on or off.
    /// </summary>
    internal class CLS_RPTVisor_DAL
    {
        #region Members
        /// <summary>
        /// Used for one thing, the table-name lookup in the constructor; no other member reads it.
        /// </summary>
        private CLS_MAESTRA MaestraDal;
        /// <summary>
        /// Passed to every database call the class makes, including the lookup helper; it stays
        /// null when the constructor finds no system connection string.
        /// </summary>
        public string ConnectionString { get; set; }
        /// <summary>
        /// Key for the table-name lookup and for InsertinBook/UpdateinBook. The SQL scripts below
        /// repeat the book name as a literal in their DES_BLOQ filter, two of them in upper case,
        /// so changing this constant does not change those scripts.
        /// </summary>
        public const string BookName = "ReporteVentasDiarias";

        /// <summary>
        /// Empty until the constructor resolves a name. It is placed straight into the SQL text of
        /// GetEntityObject and Delete, and an empty value makes the record methods return early.
        /// </summary>
        public string HeaderTableName = String.Empty;
        #endregion Members

        #region Constructors and Finalizer

        /// <summary>
        /// Initializes a new instance of the <see cref="CLS_RPTVisor_DAL" /> class.
        /// </summary>
        public CLS_RPTVisor_DAL()
        {
            // With no configured system connection string the constructor does nothing, leaving
            // ConnectionString and MaestraDal null and HeaderTableName empty, so the record
            // methods return null or 0 instead of querying.
            if (!string.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
            {
                ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                // The lookup helper receives the same connection string, so the table name comes
                // from the same database the later queries use.
                MaestraDal = new CLS_MAESTRA { ConnectionString = ConnectionString };
                // The lookup runs once per instance; a table renamed in the configuration is seen
                // only by instances created afterwards.
                HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

            }
        }

        #endregion
        #region Public Methods

        /// <summary>
        /// Gets the entity object.
        /// </summary>
        /// <param name="Id">The identifier.</param>
        /// <returns>Entity Object</returns>
        public CLS_RPTVisor_Info GetEntityObject(int Id)
        {
            // Without a resolved table name the method falls through and returns null, the same
            // result as when no row matches.
            if (!String.IsNullOrEmpty(HeaderTableName))
            {
                // Id is an int, so it lands in the text as plain digits, with a minus sign if
                // negative. NUM_DOC is matched exactly, so a record negated by Delete, say 42
                // turned into -42, is found only by asking for -42.
                DataTable tble = SqlHelper.ExecuteDatatable($"SELECT * FROM {HeaderTableName} WHERE NUM_DOC = {Id};", ConnectionString);
                // A null table or zero rows leads to null; when several rows share the NUM_DOC,
                // the first one returned is mapped and the rest are ignored.
                if (tble != null && tble.Rows.Count > 0)
                    return GetEntityObject(tble.Rows[0]);
            }

            // Null means no table name, no table, or no matching row; callers cannot tell these
            // apart.
            return null;
        }

        /// <summary>
        /// Gets the object from DataRow.
        /// </summary>
        /// <param name="row">The row.</param>
        /// <returns>Entity Object</returns>
        private CLS_RPTVisor_Info GetEntityObject(DataRow row)
        {
            // The public overload never passes null because it checks the row count first; a null
            // row reaches the throw below.
            if (row != null)
            {
                // Every column is read by name, so the row must contain each of them or the
                // DataRow indexer throws an ArgumentException; a DBNull value leaves the property
                // at its default instead.
                CLS_RPTVisor_Info obj = new CLS_RPTVisor_Info();
                // Num_Doc fills Id, the value Update later passes to UpdateinBook to find the row
                // again.
                if (row["Num_Doc"] != DBNull.Value)
			    obj.Id = Convert.ToInt32(row["Num_Doc"]);
                // Convert.ToBoolean accepts a bit or numeric column (nonzero is true) and the
                // strings "True"/"False"; other text throws a FormatException.
                if (row["Timbrado"] != DBNull.Value)
			    obj.Timbrado = Convert.ToBoolean(row["Timbrado"]);
                if (row["Fecha_Timbrado"] != DBNull.Value)
			    obj.Fecha_Timbrado = Convert.ToDateTime(row["Fecha_Timbrado"]);
                if (row["UUIDSAT"] != DBNull.Value)
			    obj.UUIDSAT = row["UUIDSAT"].ToString();
                if (row["FolioSAT"] != DBNull.Value)
			    obj.FolioSAT = row["FolioSAT"].ToString();
                if (row["SerieSAT"] != DBNull.Value)
			    obj.SerieSAT = row["SerieSAT"].ToString();
                if (row["CanceladoSAT"] != DBNull.Value)
			    obj.CanceladoSAT = Convert.ToBoolean(row["CanceladoSAT"]);
                if (row["Fecha_CancelacionSAT"] != DBNull.Value)
			    obj.Fecha_CancelacionSAT = Convert.ToDateTime(row["Fecha_CancelacionSAT"]);
                if (row["MonedaSAT"] != DBNull.Value)
			    obj.MonedaSAT = row["MonedaSAT"].ToString();
                // The column TipoCambioSAT fills the property spelled TipocambioSAT; Insert and
                // Update map it back under the column's spelling.
                if (row["TipoCambioSAT"] != DBNull.Value)
			    obj.TipocambioSAT = Convert.ToDouble(row["TipoCambioSAT"]);
                if (row["SubTotalSAT"] != DBNull.Value)
			    obj.SubTotalSAT = Convert.ToDouble(row["SubTotalSAT"]);
                if (row["SubTotalSAT_MXN"] != DBNull.Value)
			    obj.SubTotalSAT_MXN = Convert.ToDouble(row["SubTotalSAT_MXN"]);
                if (row["RFCEmisor"] != DBNull.Value)
			    obj.RFCEmisor = row["RFCEmisor"].ToString();
                if (row["RazonSocialEmisor"] != DBNull.Value)
			    obj.RazonSocialEmisor = row["RazonSocialEmisor"].ToString();
                if (row["RFCReceptor"] != DBNull.Value)
			    obj.RFCReceptor = row["RFCReceptor"].ToString();
                if (row["RazonSocialReceptor"] != DBNull.Value)
			    obj.RazonSocialReceptor = row["RazonSocialReceptor"].ToString();
                if (row["Tipo_Comprobante"] != DBNull.Value)
			    obj.Tipo_Comprobante = row["Tipo_Comprobante"].ToString();
                if (row["Nombre_Entidad"] != DBNull.Value)
			    obj.Nombre_Entidad = row["Nombre_Entidad"].ToString();
                if (row["Cuenta"] != DBNull.Value)
			    obj.Cuenta = row["Cuenta"].ToString();
                if (row["RFC"] != DBNull.Value)
			    obj.RFC = row["RFC"].ToString();
                if (row["Deposito_Cliente"] != DBNull.Value)
			    obj.Deposito_Cliente = row["Deposito_Cliente"].ToString();
                if (row["Cliente"] != DBNull.Value)
			    obj.Cliente = row["Cliente"].ToString();
                if (row["Id_Cliente"] != DBNull.Value)
			    obj.Id_Cliente = row["Id_Cliente"].ToString();
                if (row["Orden_Venta"] != DBNull.Value)
			    obj.Orden_Venta = row["Orden_Venta"].ToString();
                if (row["Folio_Fiscal"] != DBNull.Value)
			    obj.Folio_Fiscal = row["Folio_Fiscal"].ToString();
                if (row["Uuid_Fiscal"] != DBNull.Value)
			    obj.Uuid_Fiscal = row["Uuid_Fiscal"].ToString();
                if (row["Factura"] != DBNull.Value)
			    obj.Factura = row["Factura"].ToString();
                if (row["Razon_NC"] != DBNull.Value)
			    obj.Razon_NC = row["Razon_NC"].ToString();
                if (row["Desc_Razon_NC"] != DBNull.Value)
			    obj.Desc_Razon_NC = row["Desc_Razon_NC"].ToString();
                if (row["Periodo"] != DBNull.Value)
			    obj.Periodo = row["Periodo"].ToString();
                if (row["Fecha_Factura"] != DBNull.Value)
			    obj.Fecha_Factura = Convert.ToDateTime(row["Fecha_Factura"]);
                if (row["Cve_Planta"] != DBNull.Value)
			    obj.Cve_Planta = row["Cve_Planta"].ToString();
                if (row["Moneda"] != DBNull.Value)
			    obj.Moneda = row["Moneda"].ToString();
                if (row["TC_Factura"] != DBNull.Value)
			    obj.TC_Factura = row["TC_Factura"].ToString();
                if (row["Imp_Fact_Imp"] != DBNull.Value)
			    obj.Imp_Fact_Imp = Convert.ToDouble(row["Imp_Fact_Imp"]);
                if (row["Imp_Venta_MXP_Tra"] != DBNull.Value)
			    obj.Imp_Venta_MXP_Tra = Convert.ToDouble(row["Imp_Venta_MXP_Tra"]);
                if (row["Imp_Venta_USD_Tra"] != DBNull.Value)
			    obj.Imp_Venta_USD_Tra = Convert.ToDouble(row["Imp_Venta_USD_Tra"]);
                if (row["Folio"] != DBNull.Value)
			    obj.Folio = row["Folio"].ToString();
                if (row["Serie"] != DBNull.Value)
			    obj.Serie = row["Serie"].ToString();
                // Reporte is the value the report scripts compare against the TypeReport enum to
                // decide which listing a row belongs to.
                if (row["Reporte"] != DBNull.Value)
			    obj.Reporte = Convert.ToDouble(row["Reporte"]);
                if (row["TipoDocumento"] != DBNull.Value)
			    obj.TipoDocumento = row["TipoDocumento"].ToString();
                if (row["Venta_Global"] != DBNull.Value)
			    obj.Venta_Global = row["Venta_Global"].ToString();
                if (row["Mes_Timbrado"] != DBNull.Value)
			    obj.Mes_Timbrado = row["Mes_Timbrado"].ToString();
                // The entity is returned with every DBNull column left at the property's default
                // value.
                return obj;
            }
            else
            {
                throw new ArgumentNullException("El Valor del registro especificado está vacio.");
            }

        }

        /// <summary>
        /// Inserts the specified reporte ventas diarias.
        /// </summary>
        /// <param name="ReporteVentasDiarias">The reporte ventas diarias.</param>
        /// <returns>System.Int32.</returns>
        public int Insert(CLS_RPTVisor_Info ReporteVentasDiarias)
        {
            // Any failure below is rethrown as a plain Exception carrying the original message
            // only, so callers cannot catch by the original exception type and the inner stack
            // trace is not attached.
            try
            {
                // A null entity skips the database and falls through to return 0.
                if (ReporteVentasDiarias != null)
                {
                    // Each entry names a book column, the value as text and a type tag; the same
                    // names and tags are repeated in Update, and GetEntityObject reads the same
                    // columns, so a new field has to be added in all three places.
                    List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues> oFieldValues =
                        new List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>();
                   // A bool becomes the text "True" or "False" here, sent with the Campo_Double
                   // tag; the conversion to the column type happens in the book functions.
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Timbrado", ReporteVentasDiarias.Timbrado.ToString().Trim(), ModEnums.FieldType.Campo_Double));
                   // DateTime.ToString() with no format follows the current thread culture, so the
                   // date text sent to the book depends on the machine's regional settings.
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Fecha_Timbrado", ReporteVentasDiarias.Fecha_Timbrado.ToString().Trim(), ModEnums.FieldType.Campo_Date));
                   // String properties are passed through unchanged, including null, with no Trim.
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("UUIDSAT", ReporteVentasDiarias.UUIDSAT, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioSAT", ReporteVentasDiarias.FolioSAT, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("SerieSAT", ReporteVentasDiarias.SerieSAT, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CanceladoSAT", ReporteVentasDiarias.CanceladoSAT.ToString().Trim(), ModEnums.FieldType.Campo_Double));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Fecha_CancelacionSAT", ReporteVentasDiarias.Fecha_CancelacionSAT.ToString().Trim(), ModEnums.FieldType.Campo_Date));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("MonedaSAT", ReporteVentasDiarias.MonedaSAT, ModEnums.FieldType.Campo_String));
                   // The property TipocambioSAT is written to the column spelled TipoCambioSAT,
                   // mirroring the read in GetEntityObject.
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoCambioSAT", ReporteVentasDiarias.TipocambioSAT.ToString().Trim(), ModEnums.FieldType.Campo_Double));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("SubTotalSAT", ReporteVentasDiarias.SubTotalSAT.ToString().Trim(), ModEnums.FieldType.Campo_Double));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("SubTotalSAT_MXN", ReporteVentasDiarias.SubTotalSAT_MXN.ToString().Trim(), ModEnums.FieldType.Campo_Double));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RFCEmisor", ReporteVentasDiarias.RFCEmisor, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RazonSocialEmisor", ReporteVentasDiarias.RazonSocialEmisor, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RFCReceptor", ReporteVentasDiarias.RFCReceptor, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RazonSocialReceptor", ReporteVentasDiarias.RazonSocialReceptor, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Tipo_Comprobante", ReporteVentasDiarias.Tipo_Comprobante, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Nombre_Entidad", ReporteVentasDiarias.Nombre_Entidad, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Cuenta", ReporteVentasDiarias.Cuenta, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC", ReporteVentasDiarias.RFC, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Deposito_Cliente", ReporteVentasDiarias.Deposito_Cliente, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Cliente", ReporteVentasDiarias.Cliente, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Id_Cliente", ReporteVentasDiarias.Id_Cliente, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Orden_Venta", ReporteVentasDiarias.Orden_Venta, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Folio_Fiscal", ReporteVentasDiarias.Folio_Fiscal, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Uuid_Fiscal", ReporteVentasDiarias.Uuid_Fiscal, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Factura", ReporteVentasDiarias.Factura, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Razon_NC", ReporteVentasDiarias.Razon_NC, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Desc_Razon_NC", ReporteVentasDiarias.Desc_Razon_NC, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Periodo", ReporteVentasDiarias.Periodo, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Fecha_Factura", ReporteVentasDiarias.Fecha_Factura.ToString().Trim(), ModEnums.FieldType.Campo_Date));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Cve_Planta", ReporteVentasDiarias.Cve_Planta, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Moneda", ReporteVentasDiarias.Moneda, ModEnums.FieldType.Campo_String));
                   // TC_Factura is sent with the Campo_String tag because the entity keeps it as
                   // text.
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TC_Factura", ReporteVentasDiarias.TC_Factura, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Imp_Fact_Imp", ReporteVentasDiarias.Imp_Fact_Imp.ToString().Trim(), ModEnums.FieldType.Campo_Double));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Imp_Venta_MXP_Tra", ReporteVentasDiarias.Imp_Venta_MXP_Tra.ToString().Trim(), ModEnums.FieldType.Campo_Double));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Imp_Venta_USD_Tra", ReporteVentasDiarias.Imp_Venta_USD_Tra.ToString().Trim(), ModEnums.FieldType.Campo_Double));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Folio", ReporteVentasDiarias.Folio, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Serie", ReporteVentasDiarias.Serie, ModEnums.FieldType.Campo_String));
                   // Reporte decides which of the report scripts later picks this row, through
                   // their REPORTE filters.
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Reporte", ReporteVentasDiarias.Reporte.ToString().Trim(), ModEnums.FieldType.Campo_Double));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoDocumento", ReporteVentasDiarias.TipoDocumento, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Venta_Global", ReporteVentasDiarias.Venta_Global, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Mes_Timbrado", ReporteVentasDiarias.Mes_Timbrado, ModEnums.FieldType.Campo_String));
                    // The table-name check comes after the list is built, so with no table name
                    // the list is discarded and 0 is returned. The value InsertinBook returns is
                    // handed back unchanged.
                    if (!String.IsNullOrEmpty(HeaderTableName))
                        return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, oFieldValues, null, ConnectionString);

                }
            }
            catch (Exception ex)
            {
                // Only ex.Message survives; the wrapper carries no inner exception.
                throw new Exception(ex.Message);
            }
            // Reached when the entity is null or HeaderTableName is empty.
            return 0;
        }

        /// <summary>
        /// Updates the specified reporte ventas diarias.
        /// </summary>
        /// <param name="ReporteVentasDiarias">The reporte ventas diarias.</param>
        /// <returns>System.Int32.</returns>
        public int Update(CLS_RPTVisor_Info ReporteVentasDiarias)
        {
            // Same error handling as Insert: failures come back as a plain Exception with the
            // original message.
            try
            {
                // A null entity returns 0 without a database call.
                if (ReporteVentasDiarias != null)
                {
                    // Same columns, values and type tags as Insert, in the same order; the two
                    // lists have to be kept in step.
                    List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues> oFieldValues =
                        new List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>();
                   // As in Insert, the bool is sent as "True"/"False" with the Campo_Double tag.
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Timbrado", ReporteVentasDiarias.Timbrado.ToString().Trim(), ModEnums.FieldType.Campo_Double));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Fecha_Timbrado", ReporteVentasDiarias.Fecha_Timbrado.ToString().Trim(), ModEnums.FieldType.Campo_Date));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("UUIDSAT", ReporteVentasDiarias.UUIDSAT, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioSAT", ReporteVentasDiarias.FolioSAT, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("SerieSAT", ReporteVentasDiarias.SerieSAT, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CanceladoSAT", ReporteVentasDiarias.CanceladoSAT.ToString().Trim(), ModEnums.FieldType.Campo_Double));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Fecha_CancelacionSAT", ReporteVentasDiarias.Fecha_CancelacionSAT.ToString().Trim(), ModEnums.FieldType.Campo_Date));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("MonedaSAT", ReporteVentasDiarias.MonedaSAT, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoCambioSAT", ReporteVentasDiarias.TipocambioSAT.ToString().Trim(), ModEnums.FieldType.Campo_Double));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("SubTotalSAT", ReporteVentasDiarias.SubTotalSAT.ToString().Trim(), ModEnums.FieldType.Campo_Double));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("SubTotalSAT_MXN", ReporteVentasDiarias.SubTotalSAT_MXN.ToString().Trim(), ModEnums.FieldType.Campo_Double));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RFCEmisor", ReporteVentasDiarias.RFCEmisor, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RazonSocialEmisor", ReporteVentasDiarias.RazonSocialEmisor, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RFCReceptor", ReporteVentasDiarias.RFCReceptor, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RazonSocialReceptor", ReporteVentasDiarias.RazonSocialReceptor, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Tipo_Comprobante", ReporteVentasDiarias.Tipo_Comprobante, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Nombre_Entidad", ReporteVentasDiarias.Nombre_Entidad, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Cuenta", ReporteVentasDiarias.Cuenta, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC", ReporteVentasDiarias.RFC, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Deposito_Cliente", ReporteVentasDiarias.Deposito_Cliente, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Cliente", ReporteVentasDiarias.Cliente, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Id_Cliente", ReporteVentasDiarias.Id_Cliente, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Orden_Venta", ReporteVentasDiarias.Orden_Venta, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Folio_Fiscal", ReporteVentasDiarias.Folio_Fiscal, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Uuid_Fiscal", ReporteVentasDiarias.Uuid_Fiscal, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Factura", ReporteVentasDiarias.Factura, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Razon_NC", ReporteVentasDiarias.Razon_NC, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Desc_Razon_NC", ReporteVentasDiarias.Desc_Razon_NC, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Periodo", ReporteVentasDiarias.Periodo, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Fecha_Factura", ReporteVentasDiarias.Fecha_Factura.ToString().Trim(), ModEnums.FieldType.Campo_Date));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Cve_Planta", ReporteVentasDiarias.Cve_Planta, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Moneda", ReporteVentasDiarias.Moneda, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TC_Factura", ReporteVentasDiarias.TC_Factura, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Imp_Fact_Imp", ReporteVentasDiarias.Imp_Fact_Imp.ToString().Trim(), ModEnums.FieldType.Campo_Double));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Imp_Venta_MXP_Tra", ReporteVentasDiarias.Imp_Venta_MXP_Tra.ToString().Trim(), ModEnums.FieldType.Campo_Double));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Imp_Venta_USD_Tra", ReporteVentasDiarias.Imp_Venta_USD_Tra.ToString().Trim(), ModEnums.FieldType.Campo_Double));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Folio", ReporteVentasDiarias.Folio, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Serie", ReporteVentasDiarias.Serie, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Reporte", ReporteVentasDiarias.Reporte.ToString().Trim(), ModEnums.FieldType.Campo_Double));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoDocumento", ReporteVentasDiarias.TipoDocumento, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Venta_Global", ReporteVentasDiarias.Venta_Global, ModEnums.FieldType.Campo_String));
                   oFieldValues.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Mes_Timbrado", ReporteVentasDiarias.Mes_Timbrado, ModEnums.FieldType.Campo_String));
                    // The row to change is chosen by the entity's Id, so an entity built by hand
                    // needs Id filled; one from GetEntityObject already carries the Num_Doc value.
                    if (!String.IsNullOrEmpty(HeaderTableName))
                        return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, oFieldValues, null, ReporteVentasDiarias.Id, ConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            // Returned for a null entity or an empty table name.
            return 0;
        }

        /// <summary>
        /// Deletes the specified identifier.
        /// </summary>
        /// <param name="Id">The identifier.</param>
        /// <returns>System.Int32.</returns>
        public int Delete(int Id)
        {
            // With no table name nothing is touched and 0 is returned.
            if (String.IsNullOrEmpty(HeaderTableName))
                return 0;
            // Removal is a sign flip, not a DELETE: NUM_DOC 42 becomes -42, which the report
            // scripts' NUM_DOC>0 filters and GetEntityObject(42) no longer see. Calling
            // Delete(-42) matches the negated row and turns it back into 42. The SqlHelper result
            // is converted to int and returned as it comes.
            return Convert.ToInt32(SqlHelper.ExecuteNonQuery($"UPDATE {HeaderTableName} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {Id}; SELECT @@RowCount ", ConnectionString));
        }

        /// <summary>
        /// Reconciles the sales.
        /// </summary>
        /// <param name="Procedure">The procedure.</param>
        /// <returns>Messagge</returns>
        /// <exception cref="Exception"></exception>
        public string ReconcileSales(string Procedure)
        {
            // Any failure, including the error message the procedure reports, leaves this method
            // as an Exception whose text starts with the prefix in the catch below.
            try
            {
                string Message = "";
                // The procedure named by the caller receives just one parameter, the login of the
                // current global user.
                Hashtable ht = new Hashtable();
                ht.Add("@USUARIO", LORVAVEX.EVRERA.GLOBAL.gUsuario.Login);

                // The procedure's result table, if any, is read for an error text in its first
                // row.
                DataTable tbl = SqlHelper.GetTableFromStoredProcedure(Procedure, ht, ConnectionString, 999);
                // A null or empty table leaves Message empty, which counts as success.
                if (tbl != null && tbl.Rows.Count > 0 )
                {
                    // The column errMessage must exist in the result; a missing column throws, and
                    // the catch below wraps that too.
                    Message = tbl.Rows[0]["errMessage"].ToString();
                }
                // A non-empty errMessage is turned into an exception, caught right away by the
                // outer catch and rethrown with the prefix, so the caller sees
                // "CLS_ReporteVentasDiarias_DAL.ReconcileSales: " followed by the procedure's
                // text.
                if (!string.IsNullOrEmpty(Message))
                {
                    throw new Exception(Message);
                }
                else
                {
                    // On success the returned string is empty; a message never comes back as a
                    // return value.
                    return Message;
                }
            }
            catch (Exception ex)
            {
                // The prefix reads CLS_ReporteVentasDiarias_DAL rather than this class's name,
                // which is the text to search for in logs.
                throw new Exception("CLS_ReporteVentasDiarias_DAL.ReconcileSales: " + ex.Message);
            }
        }

        /// <summary>
        /// Gets the string load conciliation.
        /// </summary>
        /// <returns>Query</returns>
        /// <exception cref="Exception"></exception>
        public string GetStringLoadConciliation()
        {
            // The method builds text only and opens no connection; the returned batch has to be
            // run by whoever executes it, with @FHAINI, @FHAFIN and @TIPOFECHA supplied as
            // parameters.
            try
            {
                // AppendLine ends every fragment with a line break, so separate SQL statements in
                // the batch stay apart.
                StringBuilder sql = new StringBuilder();

                // Assigning a longer table name to this NVARCHAR(50) variable truncates it without
                // an error.
                sql.AppendLine("DECLARE @BOOKREPORTE NVARCHAR(50)");
                sql.AppendLine("DECLARE @SQL NVARCHAR(MAX)");
                sql.AppendLine("");
                // Resolves the book table at run time: takes the first active ('A') DBCONF_BLOQ
                // row with this description and reads TAB_ENC for its CVE_BLOQ from DBMAESTRA.
                // More than one DBMAESTRA row for that CVE_BLOQ makes this SET raise a subquery
                // error; no row leaves @BOOKREPORTE NULL, the concatenated @SQL then turns NULL
                // under the default null-concatenation setting, and no rows reach #TMP.
                sql.AppendLine("SET @BOOKREPORTE = (SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ =( SELECT TOP 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ='ReporteVentasDiarias' AND ESTATUS='A' ));");
                sql.AppendLine("");
                // INSERT INTO #TMP below names no columns, so rows are matched by position; the
                // select list built in @SQL must keep exactly this column order.
                sql.AppendLine("CREATE TABLE #TMP (TIMBRADO BIT,FECHA_TIMBRADO DATETIME,MES_TIMBRADO NVARCHAR(50), FECHA_FACTURA DATETIME,UUIDSAT NVARCHAR(50),FOLIOSAT NVARCHAR(50),SERIESAT NVARCHAR(50),CANCELADOSAT BIT,FECHA_CANCELACIONSAT DATETIME, SUBTOTALSAT FLOAT, TIPOCAMBIOSAT FLOAT, MONEDASAT NVARCHAR(50),SUBTOTALSAT_MXN FLOAT,TIPO_COMPROBANTE NVARCHAR(50),RFCEMISOR NVARCHAR(50), RAZONSOCIALEMISOR NVARCHAR(MAX),RFCRECEPTOR NVARCHAR(50), RAZONSOCIALRECEPTOR NVARCHAR(MAX),");
                sql.AppendLine("NOMBRE_ENTIDAD NVARCHAR (MAX), CUENTA NVARCHAR (50), RFC NVARCHAR (50), DEPOSITO_CLIENTE NVARCHAR (500), CLIENTE NVARCHAR (500), ID_CLIENTE NVARCHAR (50), ORDEN_VENTA NVARCHAR (50), FOLIO_FISCAL NVARCHAR (50), UUID_FISCAL NVARCHAR (50),");
                sql.AppendLine("FACTURA NVARCHAR (100), RAZON_NC NVARCHAR (50), DESC_RAZON_NC NVARCHAR (500), PERIODO NVARCHAR (50), CVE_PLANTA NVARCHAR (50), MONEDA NVARCHAR (50), TC_FACTURA FLOAT, IMP_FACT_IMP FLOAT, IMP_VENTA_MXP_TRA FLOAT, IMP_VENTA_USD_TRA FLOAT, FOLIO NVARCHAR (50), SERIE NVARCHAR (50), REPORTE INT, TIPODOCUMENTO NVARCHAR(50), VENTA_GLOBAL VARCHAR(2))");
                sql.AppendLine("");

                // CHAR(13) goes between fragments so that tokens from separate pieces do not run
                // together, for example the table name and WHERE.
                sql.AppendLine("SET @SQL = 'INSERT INTO #TMP'+ CHAR(13)");
                // The listed columns follow #TMP's order from TIMBRADO through VENTA_GLOBAL.
                sql.AppendLine("SET @SQL = @SQL +'SELECT TIMBRADO, FECHA_TIMBRADO,MES_TIMBRADO, FECHA_FACTURA ,UUIDSAT, FOLIOSAT, SERIESAT, CANCELADOSAT, FECHA_CANCELACIONSAT, SUBTOTALSAT, TIPOCAMBIOSAT, MONEDASAT,'+ CHAR(13) ");
                sql.AppendLine("SET @SQL = @SQL +'SUBTOTALSAT_MXN, TIPO_COMPROBANTE, RFCEMISOR, RAZONSOCIALEMISOR, RFCRECEPTOR, RAZONSOCIALRECEPTOR, NOMBRE_ENTIDAD, CUENTA, RFC,'+ CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL +'DEPOSITO_CLIENTE, CLIENTE, ID_CLIENTE, ORDEN_VENTA, FOLIO_FISCAL, UUID_FISCAL, FACTURA, RAZON_NC, DESC_RAZON_NC, PERIODO,CVE_PLANTA,'+ CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL +'MONEDA, TC_FACTURA, IMP_FACT_IMP FLOAT, IMP_VENTA_MXP_TRA FLOAT, IMP_VENTA_USD_TRA, FOLIO, SERIE, REPORTE, TIPODOCUMENTO,VENTA_GLOBAL'+ CHAR(13)");
                // The table name is concatenated into the text because a FROM clause cannot take a
                // variable; this is why the insert is run as dynamic SQL.
                sql.AppendLine("SET @SQL = @SQL +'FROM '+@BOOKREPORTE + CHAR(13) ");

                // @TIPOFECHA chooses the date column: 0 filters by FECHA_FACTURA, 1 by
                // FECHA_TIMBRADO. Any other value appends no WHERE clause, so the insert takes
                // every row of the book with no NUM_DOC, REPORTE or date filter.
                sql.AppendLine("IF (@TIPOFECHA=0) BEGIN");
                // The C# interpolation writes the numeric value of
                // TypeReport.ConciliacionLayoutVsSAT into the text when the string is built.
                // DATEADD(dd, DATEDIFF(dd, 0, x), 0) cuts both the row date and the bounds to
                // midnight, so with an end of the 5th at 08:00 a row dated the 5th at 23:00 is
                // still inside; each doubled quote pair becomes one quote within @SQL, so the
                // start and end values land as quoted literals.
                sql.AppendLine($"	SET @SQL=  @SQL + 'WHERE NUM_DOC>0 AND REPORTE= {Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("END");
                sql.AppendLine("ELSE BEGIN");
                sql.AppendLine("	IF (@TIPOFECHA=1)BEGIN");
                // Same filter as the branch above with FECHA_TIMBRADO as the compared column.
                sql.AppendLine($"		SET @SQL=  @SQL + 'WHERE NUM_DOC>0 AND REPORTE= {Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("	END");
                sql.AppendLine("END");

                // A temporary table created in the outer batch is visible inside sp_executesql,
                // which is why #TMP is created outside the dynamic statement.
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                // The sort follows the chosen date column; any value other than 0 sorts by
                // FECHA_TIMBRADO.
                sql.AppendLine("IF (@TIPOFECHA= 0)BEGIN");
                sql.AppendLine("SELECT * FROM #TMP ORDER BY FECHA_FACTURA");
                sql.AppendLine("END ELSE BEGIN ");
                sql.AppendLine("	SELECT * FROM #TMP ORDER BY FECHA_TIMBRADO");
                sql.AppendLine("END");
                sql.AppendLine("");

                // If an earlier statement aborts the batch, #TMP is not dropped here and lives
                // until the session ends.
                sql.AppendLine("DROP TABLE #TMP");

                // The returned text still contains the unresolved parameter names; nothing here
                // binds them.
                return sql.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.GetStringLoadConciliation: " + ex.Message);
            }
        }

        /// <summary>
        /// Gets the string layout sin cfdi.
        /// </summary>
        /// <returns>Query</returns>
        /// <exception cref="Exception"></exception>
        public string GetStringLayoutSinCFDI()
        {
            // Text builder only, like GetStringLoadConciliation, except that the batch uses
            // @FHAINI and @FHAFIN and has no @TIPOFECHA switch.
            try
            {
                StringBuilder sql = new StringBuilder();

                sql.AppendLine("DECLARE @BOOKREPORTE NVARCHAR(50)");
                sql.AppendLine("DECLARE @SQL NVARCHAR(MAX)");
                sql.AppendLine("");
                // Same run-time lookup of the book table as in the other scripts.
                sql.AppendLine("SET @BOOKREPORTE = (SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ =( SELECT TOP 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ='ReporteVentasDiarias' AND ESTATUS='A' ));");
                sql.AppendLine("");
                // Column order must match the select list below, because the insert into #TMP is
                // positional.
                sql.AppendLine("CREATE TABLE #TMP (NOMBRE_ENTIDAD NVARCHAR (MAX), CUENTA NVARCHAR (50), RFC NVARCHAR (50), DEPOSITO_CLIENTE NVARCHAR (500), CLIENTE NVARCHAR (500), ID_CLIENTE NVARCHAR (50), ORDEN_VENTA NVARCHAR (50), FOLIO_FISCAL NVARCHAR (50), UUID_FISCAL NVARCHAR (50),");
                sql.AppendLine("FACTURA NVARCHAR (100), RAZON_NC NVARCHAR (50), DESC_RAZON_NC NVARCHAR (500), PERIODO NVARCHAR (50), CVE_PLANTA NVARCHAR (50), MONEDA NVARCHAR (50), TC_FACTURA FLOAT, IMP_FACT_IMP FLOAT, IMP_VENTA_MXP_TRA FLOAT, IMP_VENTA_USD_TRA FLOAT, FOLIO NVARCHAR (50), SERIE NVARCHAR (50), FECHA_FACTURA DATETIME,REPORTE INT, TIPODOCUMENTO NVARCHAR(50), VENTA_GLOBAL NVARCHAR(2))");
                sql.AppendLine("");
                // The pieces of @SQL are joined with CHAR(13) so keywords from separate pieces
                // stay apart.
                sql.AppendLine("SET @SQL = 'INSERT INTO #TMP'+ CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL +'SELECT NOMBRE_ENTIDAD, CUENTA, RFC,'+ CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL +'DEPOSITO_CLIENTE, CLIENTE, ID_CLIENTE, ORDEN_VENTA, FOLIO_FISCAL, UUID_FISCAL, FACTURA, RAZON_NC, DESC_RAZON_NC, PERIODO,CVE_PLANTA,'+ CHAR(13) ");
                sql.AppendLine("SET @SQL = @SQL +'MONEDA, TC_FACTURA, IMP_FACT_IMP FLOAT, IMP_VENTA_MXP_TRA FLOAT, IMP_VENTA_USD_TRA, FOLIO, SERIE, FECHA_FACTURA,REPORTE, TIPODOCUMENTO,VENTA_GLOBAL'+ CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL + 'FROM ' +@BOOKREPORTE + CHAR(13) ");
                // AND binds tighter than OR in SQL, so the middle condition reads: Folio_Fiscal or
                // Uuid_Fiscal not empty, OR both empty AND TipoDocumento 'NA'. A row with an
                // Uuid_Fiscal is kept whatever its TipoDocumento; a row with both empty and
                // TipoDocumento 'SWAPS' is left out. The date range is checked on FECHA_FACTURA,
                // cut to whole days.
                sql.AppendLine($"SET @SQL = @SQL + 'WHERE  NUM_DOC>0 AND REPORTE ={Convert.ToInt32(CLS_Enums_Info.TypeReport.LayoutSinSAT)} " +
                    "AND ((ISNULL(Folio_Fiscal,'''')<>'''' OR ISNULL(Uuid_Fiscal,'''')<>'''') OR (ISNULL(Folio_Fiscal,'''')='''' AND ISNULL(Uuid_Fiscal,'''')='''') AND ISNULL(TipoDocumento,'''')=''NA'') " +
                    "AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) " +
                    "AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                // Runs the insert in a scope that can see #TMP from the outer batch.
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");
                // No ORDER BY, so the order of the returned rows is not set by the script.
                sql.AppendLine("SELECT * FROM #TMP");
                sql.AppendLine("");
                sql.AppendLine("DROP TABLE #TMP");
                return sql.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.GetStringLayoutSinCFDI: " + ex.Message);
            }
        }

        /// <summary>
        /// Gets the string cfdi sin layout.
        /// </summary>
        /// <returns>Query</returns>
        /// <exception cref="Exception"></exception>
        public string GetStringCFDISinLayout()
        {
            try
            {
                StringBuilder sql = new StringBuilder();

                // Text builder for the rows filed under TypeReport.SATSinLayout; the batch expects
                // @FHAINI and @FHAFIN as parameters.
                sql.AppendLine("DECLARE @BOOKREPORTE NVARCHAR(50)");
                sql.AppendLine("DECLARE @SQL NVARCHAR(MAX)");
                sql.AppendLine("");
                // #TMP is created before @BOOKREPORTE is set; the order of these two statements
                // does not matter. The insert is positional, so the eleventh select item, an
                // unnamed CASE, lands in SUBTOTALSAT_MXN.
                sql.AppendLine("CREATE TABLE #TMP (TIMBRADO BIT,FECHA_TIMBRADO DATETIME,UUIDSAT NVARCHAR(50),FOLIOSAT NVARCHAR(50),SERIESAT NVARCHAR(50),CANCELADOSAT BIT,FECHA_CANCELACIONSAT DATETIME, TIPOCAMBIOSAT FLOAT, MONEDASAT NVARCHAR(50), SUBTOTALSAT FLOAT,SUBTOTALSAT_MXN FLOAT,TIPO_COMPROBANTE NVARCHAR(50),RFCEMISOR NVARCHAR(50), RAZONSOCIALEMISOR NVARCHAR(MAX),RFCRECEPTOR NVARCHAR(50), RAZONSOCIALRECEPTOR NVARCHAR(MAX))");
                sql.AppendLine("");
                // Same run-time lookup of the book table as in the other scripts.
                sql.AppendLine("SET @BOOKREPORTE = (SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ =( SELECT TOP 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ='ReporteVentasDiarias' AND ESTATUS='A' ));");
                sql.AppendLine("");
                // The select below keeps #TMP's column order up to MONEDASAT, then supplies
                // computed amounts.
                sql.AppendLine("SET @SQL= 'INSERT INTO #TMP'+ CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL + 'SELECT TIMBRADO, FECHA_TIMBRADO, UUIDSAT, FOLIOSAT, SERIESAT, CANCELADOSAT, FECHA_CANCELACIONSAT, TIPOCAMBIOSAT, MONEDASAT,' + CHAR(13)");
                // EGRESO rows have their subtotal negated, so 100 becomes -100; other types keep
                // the sign.
                sql.AppendLine("SET @SQL = @SQL + 'CASE WHEN TIPO_COMPROBANTE =''EGRESO'' THEN SUBTOTALSAT*(-1) ELSE SUBTOTALSAT END AS SUBTOTALSAT,'+CHAR(13)");
                // This CASE computes the MXN amount from SUBTOTALSAT and TipoCambioSAT instead of
                // reading the stored SUBTOTALSAT_MXN.
                sql.AppendLine("SET @SQL = @SQL + 'CASE'+CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL + 'WHEN TIPO_COMPROBANTE =''EGRESO''THEN'+CHAR(13)");
                // For EGRESO with a rate above 1 the negated subtotal is multiplied: 100 at 17.5
                // gives -1750. A NULL rate is read as 1, which is not above 1, so the amount stays
                // -100.
                sql.AppendLine("SET @SQL = @SQL + 'CASE WHEN ISNULL(TipoCambioSAT,1)>1 THEN SUBTOTALSAT*(-1) * TipoCambioSAT ELSE SUBTOTALSAT*(-1) END'+CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL + 'ELSE'+CHAR(13)");
                // Non-EGRESO rows: a NULL rate is read as 0 and a rate of 1 or less is not
                // applied, so 100 at 0.5 stays 100; 100 at 17.5 becomes 1750.
                sql.AppendLine("SET @SQL = @SQL + '	CASE WHEN ISNULL(TipoCambioSAT,0)> 1 THEN SUBTOTALSAT *TipoCambioSAT ELSE SUBTOTALSAT END'+CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL + 'END,'+CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL + 'TIPO_COMPROBANTE,RFCEMISOR, RAZONSOCIALEMISOR,RFCRECEPTOR, RAZONSOCIALRECEPTOR'+CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL + 'FROM '+ @BOOKREPORTE + CHAR(13)");
                // (int) gives the same number as Convert.ToInt32 used elsewhere. Only
                // FECHA_TIMBRADO is compared against the range, cut to whole days.
                sql.AppendLine($"SET @SQL = @SQL + 'WHERE  NUM_DOC>0 AND REPORTE= {(int)CLS_Enums_Info.TypeReport.SATSinLayout} " +
                    "AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0,'''+CONVERT(VARCHAR, @FHAINI,121)+'''), 0) " +
                    "and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR, @FHAFIN,121)+'''), 0)'");
                // Runs the dynamic insert, which can see the outer #TMP.
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");
                // Cancelled rows stay in the listing but with both amounts set to 0; a NULL
                // CANCELADOSAT counts as not cancelled.
                sql.AppendLine("UPDATE #TMP SET SubTotalSAT=0 , SubTotalSAT_MXN =0 WHERE ISNULL(CANCELADOSAT,0) =1");
                sql.AppendLine("");
                // Returned without ORDER BY.
                sql.AppendLine("SELECT * FROM #TMP");
                sql.AppendLine("");
                sql.AppendLine("DROP TABLE #TMP");
                return sql.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.GetStringCFDISinLayout: " + ex.Message);
            }
        }

        /// <summary>
        /// Gets the string global sales.
        /// </summary>
        /// <returns>Query</returns>
        /// <exception cref="Exception"></exception>
        public string GetStringGlobalSales()
        {
            // Same batch as GetStringCFDISinLayout, apart from choosing rows whose REPORTE matches
            // TypeReport.VentasGlobales.
            try
            {
                StringBuilder sql = new StringBuilder();

                sql.AppendLine("DECLARE @BOOKREPORTE NVARCHAR(50)");
                sql.AppendLine("DECLARE @SQL NVARCHAR(MAX)");
                sql.AppendLine("");
                // Same columns and positional order as in GetStringCFDISinLayout, so the same
                // select list fits.
                sql.AppendLine("CREATE TABLE #TMP (TIMBRADO BIT,FECHA_TIMBRADO DATETIME,UUIDSAT NVARCHAR(50),FOLIOSAT NVARCHAR(50),SERIESAT NVARCHAR(50),CANCELADOSAT BIT,FECHA_CANCELACIONSAT DATETIME, TIPOCAMBIOSAT FLOAT, MONEDASAT NVARCHAR(50), SUBTOTALSAT FLOAT,SUBTOTALSAT_MXN FLOAT,TIPO_COMPROBANTE NVARCHAR(50),RFCEMISOR NVARCHAR(50), RAZONSOCIALEMISOR NVARCHAR(MAX),RFCRECEPTOR NVARCHAR(50), RAZONSOCIALRECEPTOR NVARCHAR(MAX))");
                sql.AppendLine("");
                sql.AppendLine("SET @BOOKREPORTE = (SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ =( SELECT TOP 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ='ReporteVentasDiarias' AND ESTATUS='A' ));");
                sql.AppendLine("");
                sql.AppendLine("SET @SQL= 'INSERT INTO #TMP'+ CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL + 'SELECT TIMBRADO, FECHA_TIMBRADO, UUIDSAT, FOLIOSAT, SERIESAT, CANCELADOSAT, FECHA_CANCELACIONSAT, TIPOCAMBIOSAT, MONEDASAT,' + CHAR(13)");
                // EGRESO subtotals are negated, as in GetStringCFDISinLayout.
                sql.AppendLine("SET @SQL = @SQL + 'CASE WHEN TIPO_COMPROBANTE =''EGRESO'' THEN SUBTOTALSAT*(-1) ELSE SUBTOTALSAT END AS SUBTOTALSAT,'+CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL + 'CASE'+CHAR(13)");
                // The MXN amount is the subtotal times TipoCambioSAT when the rate is above 1,
                // with the same sign rule; a NULL rate leaves the subtotal as it is.
                sql.AppendLine("SET @SQL = @SQL + 'WHEN TIPO_COMPROBANTE =''EGRESO''THEN'+CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL + 'CASE WHEN ISNULL(TipoCambioSAT,1)>1 THEN SUBTOTALSAT*(-1) * TipoCambioSAT ELSE SUBTOTALSAT*(-1) END'+CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL + 'ELSE'+CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL + '	CASE WHEN ISNULL(TipoCambioSAT,0)> 1 THEN SUBTOTALSAT *TipoCambioSAT ELSE SUBTOTALSAT END'+CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL + 'END,'+CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL + 'TIPO_COMPROBANTE,RFCEMISOR, RAZONSOCIALEMISOR,RFCRECEPTOR, RAZONSOCIALRECEPTOR'+CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL + 'FROM '+ @BOOKREPORTE + CHAR(13)");
                // Rows are chosen by the VentasGlobales report value and by FECHA_TIMBRADO cut to
                // whole days.
                sql.AppendLine($"SET @SQL = @SQL + 'WHERE  NUM_DOC>0 AND REPORTE= {(int)CLS_Enums_Info.TypeReport.VentasGlobales} " +
                    "AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0,'''+CONVERT(VARCHAR, @FHAINI,121)+'''), 0) " +
                    "and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR, @FHAFIN,121)+'''), 0)'");
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");
                // Cancelled rows are listed with zero amounts; NULL counts as not cancelled.
                sql.AppendLine("UPDATE #TMP SET SubTotalSAT=0 , SubTotalSAT_MXN =0 WHERE ISNULL(CANCELADOSAT,0) =1");
                sql.AppendLine("");
                sql.AppendLine("SELECT * FROM #TMP");
                sql.AppendLine("");
                sql.AppendLine("DROP TABLE #TMP");
                return sql.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.GetStringCFDISinLayout: " + ex.Message);
            }
        }

        /// <summary>
        /// Gets the string resumen.
        /// </summary>
        /// <returns>Query</returns>
        /// <exception cref="Exception"></exception>
        public string GetStringResumen()
        {
            try
            {
                StringBuilder sql = new StringBuilder();

                // Text builder for the summary: the batch expects @FHAINI, @FHAFIN and @TIPOFECHA,
                // the names LoadResumenVentas binds.
                sql.AppendLine("DECLARE @BOOKREPORTE NVARCHAR(50)");
                sql.AppendLine("DECLARE @SQL NVARCHAR(MAX)");
                sql.AppendLine("DECLARE @GRUPO INT");
                // @ID and @TOTALES are filled by the cursor near the end; @TOTAL holds the grand
                // total the percentages are divided by.
                sql.AppendLine("DECLARE @ID FLOAT");
                sql.AppendLine("DECLARE @TOTAL FLOAT");
                sql.AppendLine("DECLARE @TOTALES FLOAT");
                sql.AppendLine("DECLARE @PORCENTAJE FLOAT");
                sql.AppendLine("");
                // Same run-time lookup of the book table as in the other scripts.
                sql.AppendLine("SET @BOOKREPORTE = (SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ =( SELECT TOP 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ='ReporteVentasDiarias' AND ESTATUS='A' ));");
                sql.AppendLine("");
                // The five staging tables share ID, TIPO, MONEDA, SUBTOTAL_USD, SUBTOTAL_MXN and
                // CANCELADO so their contents can be grouped into #RESUMEN in the same way.
                sql.AppendLine("CREATE TABLE #CONCILIACION_VENTAS_VS_SAT(ID INT,TIPO NVARCHAR(100),  MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT)");
                sql.AppendLine("CREATE TABLE #LAYOUT_SIN_CFDI(ID INT,TIPO NVARCHAR(100), MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT)");
                sql.AppendLine("CREATE TABLE #CFDI_SIN_LAYOUT(ID INT,TIPO NVARCHAR(100),MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT)");
                // ID is FLOAT here so the subtotal marker rows can use 4.1, 6.1, 10.1, 14.1 and
                // 18.1 and the grand row 99. GRUPO tags the source block of a detail row, 0 to 4;
                // DIV is 0 for detail rows and 1 for total rows.
                sql.AppendLine("CREATE TABLE #RESUMEN(ID FLOAT ,TIPO NVARCHAR(100),TOTALREGISTROS INT, MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT,TOTALES FLOAT, PORCENTAJE FLOAT,CONCEPTO NVARCHAR(100),GRUPO INT,DIV BIT)");
                sql.AppendLine("CREATE TABLE #RESUMEN_TMP(ID INT ,TIPO NVARCHAR(100),TIPODOCUMENTO NVARCHAR(50),TOTALREGISTROS INT, MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT)");
                sql.AppendLine("CREATE TABLE #CFDI_GLOBALES_SIN_LAYOUT(ID INT,TIPO NVARCHAR(100),MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT)");
                sql.AppendLine("CREATE TABLE #LAYOUT_EXCLUIDOS(ID INT,TIPO NVARCHAR(100),TIPODOCUMENTO NVARCHAR(50), MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT)");
                sql.AppendLine("");
                // First block, GRUPO 0: rows of the ConciliacionLayoutVsSAT report, taken in two
                // passes, not cancelled and then cancelled.
                sql.AppendLine("/*Ventas conciliadas x moneda vigentes*/");
                sql.AppendLine("SET @SQL= 'INSERT INTO #CONCILIACION_VENTAS_VS_SAT'+ CHAR(13)");
                // TIPO is built from MONEDASAT, for example 'VENTAS CONCILIADAS (USD)'. A NULL
                // MONEDASAT makes TIPO NULL under the default null concatenation, and COUNT(TIPO)
                // later counts such rows as 0.
                sql.AppendLine("SET @SQL= @SQL + 'SELECT 1,''VENTAS CONCILIADAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                // The USD column takes Imp_Venta_USD_Tra when MONEDA is neither 'MXN' nor 'MXP',
                // else 0; MONEDA 'USD' with 100 USD and 1800 MXP gives (100, 1800), MONEDA 'MXN'
                // gives (0, MXP amount). A NULL MONEDA fails the test and gives 0. The label uses
                // MONEDASAT while this test uses MONEDA.
                sql.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDA<>''MXN'' AND MONEDA<>''MXP'' THEN Imp_Venta_USD_Tra ELSE 0 END,Imp_Venta_MXP_Tra,0'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");

                // As in GetStringLoadConciliation, 0 filters by FECHA_FACTURA, 1 by
                // FECHA_TIMBRADO, and another value adds no WHERE clause at all.
                sql.AppendLine("IF(@TIPOFECHA=0) BEGIN");
                // ISNULL(CANCELADOSAT,0) = 0 keeps rows marked 0 or NULL as not cancelled.
                sql.AppendLine($"	SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0) = 0 AND REPORTE= {Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("END ELSE BEGIN");
                sql.AppendLine("	IF(@TIPOFECHA=1) BEGIN");
                sql.AppendLine($"	SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0) = 0 AND REPORTE= {Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("	END");
                sql.AppendLine("END");

                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                // The second pass repeats the first for cancelled rows, with CANCELADAS in the
                // label and CANCELADO set to 1.
                sql.AppendLine("/*Ventas conciliadas x moneda cancelados*/");
                sql.AppendLine("SET @SQL= 'INSERT INTO #CONCILIACION_VENTAS_VS_SAT'+ CHAR(13)");
                // The word CANCELADAS in the label keeps these rows in separate TIPO groups, which
                // the ID renumbering below relies on.
                sql.AppendLine("SET @SQL= @SQL + 'SELECT 1,''VENTAS CONCILIADAS CANCELADAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                // Same amount rule as the first pass; the trailing 1 fills CANCELADO.
                sql.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDA<>''MXN'' AND MONEDA<>''MXP'' THEN Imp_Venta_USD_Tra ELSE 0 END,Imp_Venta_MXP_Tra,1'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");

                sql.AppendLine("IF(@TIPOFECHA=0) BEGIN");
                sql.AppendLine($"	SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0) = 1 AND REPORTE= {Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("END ELSE BEGIN");
                sql.AppendLine("	IF(@TIPOFECHA=1) BEGIN");
                sql.AppendLine($"	SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0) = 1 AND REPORTE= {Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("	END");
                sql.AppendLine("END");

                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                // Groups both passes together; rows of the same ID, TIPO, MONEDA and CANCELADO
                // become one line with a count and two sums.
                sql.AppendLine("/*Insertando ventas conciliadas vigentes y cancelados*/");
                // GRUPO 0 and DIV 0 mark these as detail rows of the first block.
                sql.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,GRUPO,DIV)");
                sql.AppendLine("SELECT ID,TIPO,COUNT(TIPO),MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO,0,0 FROM #CONCILIACION_VENTAS_VS_SAT");
                sql.AppendLine("GROUP BY ID,TIPO,MONEDA,CANCELADO");
                sql.AppendLine("");

                // Marker row 4.1 holds the block's MXN total in TOTALES; its TIPO, GRUPO and
                // amounts stay NULL, so later "WHERE GRUPO = n" sums never include it.
                sql.AppendLine("INSERT INTO #RESUMEN (ID,TOTALES,CONCEPTO,DIV)");
                // An aggregate without GROUP BY yields one row even when the block is empty, so
                // the marker row exists with a NULL total.
                sql.AppendLine("SELECT 4.1,SUM(SUBTOTAL_MXN),'Conciliado',1 FROM #RESUMEN WHERE GRUPO =0");
                sql.AppendLine("");

                // Second block, GRUPO 1: rows of the LayoutSinSAT report, labelled by MONEDA.
                sql.AppendLine("/*Ventas no conciliadas*/");
                sql.AppendLine("SET @SQL= 'INSERT INTO #LAYOUT_SIN_CFDI'+ CHAR(13)");
                // Same USD/MXN amount split as the first block, with CANCELADO fixed at 0.
                sql.AppendLine("SET @SQL= @SQL + 'SELECT 2,''VENTAS NO CONCILIADAS (''+MONEDA+'')'',MONEDA,CASE WHEN (MONEDA<>''MXN'' AND MONEDA<>''MXP'') THEN IMP_VENTA_USD_TRA ELSE 0 END,IMP_VENTA_MXP_TRA,0'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                // Same Folio/Uuid condition and operator precedence as GetStringLayoutSinCFDI;
                // this block filters on FECHA_FACTURA whatever @TIPOFECHA is.
                sql.AppendLine($"SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND REPORTE = {Convert.ToInt32(CLS_Enums_Info.TypeReport.LayoutSinSAT)} AND ((ISNULL(Folio_Fiscal,'''')<>'''' OR ISNULL(Uuid_Fiscal,'''')<>'''') OR (ISNULL(Folio_Fiscal,'''')='''' AND ISNULL(Uuid_Fiscal,'''')='''') AND ISNULL(TipoDocumento,'''')=''NA'') AND DATEADD(dd, DATEDIFF(dd, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                // Groups the second block into #RESUMEN with GRUPO 1.
                sql.AppendLine("/*Insertando ventas sin conciliar*/");
                sql.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,GRUPO,DIV)");
                sql.AppendLine("SELECT ID,TIPO,COUNT(TIPO),MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO,1,0 FROM #LAYOUT_SIN_CFDI");
                sql.AppendLine("GROUP BY ID,TIPO,MONEDA,CANCELADO");
                sql.AppendLine("");

                // Marker row 6.1 totals GRUPO 1 in MXN.
                sql.AppendLine("INSERT INTO #RESUMEN (ID,TOTALES,CONCEPTO,DIV)");
                sql.AppendLine("SELECT 6.1,SUM(SUBTOTAL_MXN),'Vtas no Conciliadas',1 FROM #RESUMEN WHERE GRUPO =1");
                sql.AppendLine("");

                // Third block, GRUPO 2: LayoutSinSAT rows whose TIPODOCUMENTO is one of four
                // listed values.
                sql.AppendLine("/*Ventas no excluidas*/");
                sql.AppendLine("SET @SQL= 'INSERT INTO #LAYOUT_EXCLUIDOS'+ CHAR(13)");
                // The label wraps the trimmed TIPODOCUMENTO, for example 'VENTAS EXCLUIDAS
                // (SWAPS)', which the renumbering below matches exactly.
                sql.AppendLine("SET @SQL= @SQL + 'SELECT 2,''VENTAS EXCLUIDAS (''+RTRIM(LTRIM(TIPODOCUMENTO))+'')'',TIPODOCUMENTO,MONEDA,CASE WHEN (MONEDA<>''MXN'' AND MONEDA<>''MXP'') THEN IMP_VENTA_USD_TRA ELSE 0 END,IMP_VENTA_MXP_TRA,0'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                // Every row of this block starts with ID 2 until the renumbering below.
                sql.AppendLine($"SET @SQL= @SQL + 'WHERE NUM_DOC >0 AND REPORTE = {Convert.ToInt32(CLS_Enums_Info.TypeReport.LayoutSinSAT)}'+CHAR(13)");
                // The piece ends with ')', so the next 'AND' needs no CHAR(13) to stay a separate
                // token.
                sql.AppendLine("SET @SQL = @SQL + 'AND (TIPODOCUMENTO=''COBERTURAS'' OR TIPODOCUMENTO=''INICIATIVAS'' OR TIPODOCUMENTO=''SWAPS'' OR TIPODOCUMENTO=''VARIABLES'')'");
                sql.AppendLine("SET @SQL = @SQL + 'AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0,'''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                // Grouping goes through #RESUMEN_TMP because this block also groups by
                // TIPODOCUMENTO, a column #RESUMEN does not have.
                sql.AppendLine("/*Calculado ventas excluidas*/");
                sql.AppendLine("INSERT INTO #RESUMEN_TMP (ID,TIPO,TOTALREGISTROS,TIPODOCUMENTO,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO)");
                sql.AppendLine("SELECT ID,TIPO,COUNT(TIPO),TIPODOCUMENTO,MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO FROM #LAYOUT_EXCLUIDOS");
                sql.AppendLine("GROUP BY ID,TIPO,TIPODOCUMENTO,MONEDA,CANCELADO");
                sql.AppendLine("");

                // The grouped rows are copied into #RESUMEN with GRUPO 2 and DIV 0.
                sql.AppendLine("/*Insertando ventas excluidas*/");
                sql.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,GRUPO,DIV)");
                sql.AppendLine("SELECT ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,2,0 FROM #RESUMEN_TMP");
                sql.AppendLine("");

                // Marker row 10.1 totals GRUPO 2 in MXN.
                sql.AppendLine("INSERT INTO #RESUMEN (ID,TOTALES,CONCEPTO, DIV)");
                sql.AppendLine("SELECT 10.1,SUM(SUBTOTAL_MXN),'No Aplican',1 FROM #RESUMEN WHERE GRUPO = 2");
                sql.AppendLine("");

                // Fourth block, GRUPO 3: rows of the SATSinLayout report, by FECHA_TIMBRADO, not
                // cancelled and then cancelled.
                sql.AppendLine("/*CFDI sin ventas conciliadas x moneda vigentes*/");
                sql.AppendLine("SET @SQL= 'INSERT INTO #CFDI_SIN_LAYOUT'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'SELECT 3,''CFDI SIN VENTAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                // Here the USD column takes SUBTOTALSAT whenever MONEDASAT is not 'MXN', so an
                // 'MXP' row also lands in the USD column; the MXN column takes the stored
                // SUBTOTALSAT_MXN.
                sql.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDASAT<>''MXN'' THEN SUBTOTALSAT ELSE 0 END,SUBTOTALSAT_MXN, 0'+CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                // Rows are chosen by FECHA_TIMBRADO cut to whole days, ignoring @TIPOFECHA.
                sql.AppendLine($"SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0)=0 AND REPORTE= {Convert.ToInt32(CLS_Enums_Info.TypeReport.SATSinLayout)} AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                // Cancelled pass of the fourth block, marked with CANCELADAS in the label and
                // CANCELADO 1.
                sql.AppendLine("/*CFDI sin ventas conciliadas x moneda cancelados*/");
                sql.AppendLine("SET @SQL= 'INSERT INTO #CFDI_SIN_LAYOUT'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'SELECT 3,''CFDI SIN VENTAS CANCELADAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDASAT<>''MXN'' THEN SUBTOTALSAT ELSE 0 END,SUBTOTALSAT_MXN, 1'+CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                sql.AppendLine($"SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0)=1 AND REPORTE= {Convert.ToInt32(CLS_Enums_Info.TypeReport.SATSinLayout)} AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                // Negative amounts are made positive before grouping, so -250 is summed as 250 and
                // the block totals are of absolute values.
                sql.AppendLine("UPDATE #CFDI_SIN_LAYOUT SET SUBTOTAL_MXN = SUBTOTAL_MXN *(-1) WHERE SUBTOTAL_MXN <0");
                sql.AppendLine("UPDATE #CFDI_SIN_LAYOUT SET SUBTOTAL_USD = SUBTOTAL_USD *(-1) WHERE SUBTOTAL_USD <0");
                sql.AppendLine("");

                // Groups the fourth block into #RESUMEN with GRUPO 3.
                sql.AppendLine("/*Insertando CFIDI x moneda vigentes y cancelados*/");
                sql.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,GRUPO,DIV)");
                sql.AppendLine("SELECT ID,TIPO,COUNT(TIPO),MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO,3,0 FROM #CFDI_SIN_LAYOUT");
                sql.AppendLine("GROUP BY ID,TIPO,MONEDA,CANCELADO");
                sql.AppendLine("");

                // Marker row 14.1 totals GRUPO 3 in MXN.
                sql.AppendLine("INSERT INTO #RESUMEN (ID,TOTALES,CONCEPTO,DIV)");
                sql.AppendLine("SELECT 14.1,SUM(SUBTOTAL_MXN),'SAT sin Conciliar',1 FROM #RESUMEN WHERE GRUPO = 3");
                sql.AppendLine("");

                // Fifth block, GRUPO 4: the same two passes over rows of the VentasGlobales
                // report.
                sql.AppendLine("/*CFDI globales sin ventas conciliadas x moneda vigentes*/");
                sql.AppendLine("SET @SQL= 'INSERT INTO #CFDI_GLOBALES_SIN_LAYOUT'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'SELECT 3,''CFDI GLOBALES SIN VENTAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                // Same amount rule as the fourth block: USD column unless MONEDASAT is 'MXN'.
                sql.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDASAT<>''MXN'' THEN SUBTOTALSAT ELSE 0 END,SUBTOTALSAT_MXN, 0'+CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                // Rows are chosen by FECHA_TIMBRADO cut to whole days.
                sql.AppendLine($"SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0)=0 AND REPORTE= {Convert.ToInt32(CLS_Enums_Info.TypeReport.VentasGlobales)} AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                sql.AppendLine("/*CFDI globales sin ventas conciliadas x moneda cancelados*/");
                sql.AppendLine("SET @SQL= 'INSERT INTO #CFDI_GLOBALES_SIN_LAYOUT'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'SELECT 3,''CFDI GLOBALES SIN VENTAS CANCELADAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDASAT<>''MXN'' THEN SUBTOTALSAT ELSE 0 END,SUBTOTALSAT_MXN, 1'+CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                sql.AppendLine($"SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0)=1 AND REPORTE= {Convert.ToInt32(CLS_Enums_Info.TypeReport.VentasGlobales)} AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                // Negative amounts are made positive before grouping, as in the fourth block.
                sql.AppendLine("UPDATE #CFDI_GLOBALES_SIN_LAYOUT SET SUBTOTAL_MXN = SUBTOTAL_MXN *(-1) WHERE SUBTOTAL_MXN <0");
                sql.AppendLine("UPDATE #CFDI_GLOBALES_SIN_LAYOUT SET SUBTOTAL_USD = SUBTOTAL_USD *(-1) WHERE SUBTOTAL_USD <0");
                sql.AppendLine("");

                sql.AppendLine("/*Insertando CFDI globales sin conciliar*/");
                sql.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,GRUPO,DIV)");
                // Groups the fifth block into #RESUMEN with GRUPO 4.
                sql.AppendLine("SELECT ID,TIPO,COUNT(TIPO),MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO,4,0 FROM #CFDI_GLOBALES_SIN_LAYOUT");
                sql.AppendLine("GROUP BY ID,TIPO,MONEDA,CANCELADO");
                sql.AppendLine("");

                // Marker row 18.1 totals GRUPO 4; it is the last block marker.
                sql.AppendLine("INSERT INTO #RESUMEN (ID,TOTALES,CONCEPTO,DIV)");
                sql.AppendLine("SELECT 18.1,SUM(SUBTOTAL_MXN),'Vtas Globales sin Conciliar',1 FROM #RESUMEN WHERE GRUPO = 4");
                sql.AppendLine("");

                // The renumbering replaces the block IDs with display positions 1 to 18, matching
                // labels as exact text. A label with another currency code, such as 'VENTAS
                // CONCILIADAS (EUR)', keeps its block ID. Marker rows have NULL TIPO and keep 4.1
                // to 18.1, so ORDER BY ID puts each marker right after the last detail ID of its
                // block (4, 6, 10, 14, 18).
                sql.AppendLine("UPDATE #RESUMEN SET ID=1 WHERE TIPO='VENTAS CONCILIADAS (MXN)' OR TIPO='CFDI SIN LAYOUT (MXN)'");
                sql.AppendLine("UPDATE #RESUMEN SET ID=2 WHERE TIPO='VENTAS CONCILIADAS CANCELADAS (MXN)' OR TIPO='CFDI SIN LAYOUT (MXN)'");
                // USD detail rows come after the MXN ones of their block, ahead of its marker.
                sql.AppendLine("UPDATE #RESUMEN SET ID=3 WHERE TIPO='VENTAS CONCILIADAS (USD)'");
                sql.AppendLine("UPDATE #RESUMEN SET ID=4 WHERE TIPO='VENTAS CONCILIADAS CANCELADAS (USD)'");
                sql.AppendLine("UPDATE #RESUMEN SET ID=5 WHERE TIPO='VENTAS NO CONCILIADAS (MXP)' OR TIPO='VENTAS NO CONCILIADAS (MXN)'");
                sql.AppendLine("UPDATE #RESUMEN SET ID=6 WHERE TIPO='VENTAS NO CONCILIADAS (USD)'");
                sql.AppendLine("UPDATE #RESUMEN SET ID=7 WHERE TIPO='VENTAS EXCLUIDAS (COBERTURAS)'");
                sql.AppendLine("UPDATE #RESUMEN SET ID=8 WHERE TIPO='VENTAS EXCLUIDAS (INICIATIVAS)'");
                sql.AppendLine("UPDATE #RESUMEN SET ID=9 WHERE TIPO='VENTAS EXCLUIDAS (SWAPS)'");
                sql.AppendLine("UPDATE #RESUMEN SET ID=10 WHERE TIPO='VENTAS EXCLUIDAS (VARIABLES)'");
                sql.AppendLine("UPDATE #RESUMEN SET ID=11 WHERE TIPO='CFDI SIN VENTAS (MXP)' OR TIPO='CFDI SIN VENTAS (MXN)'");
                sql.AppendLine("UPDATE #RESUMEN SET ID=12 WHERE TIPO='CFDI SIN VENTAS CANCELADAS (MXP)' OR TIPO='CFDI SIN VENTAS CANCELADAS (MXN)'");
                sql.AppendLine("UPDATE #RESUMEN SET ID=13 WHERE TIPO='CFDI SIN VENTAS (USD)'");
                sql.AppendLine("UPDATE #RESUMEN SET ID=14 WHERE TIPO='CFDI SIN VENTAS CANCELADAS (USD)'");
                sql.AppendLine("UPDATE #RESUMEN SET ID=15 WHERE TIPO='CFDI GLOBALES SIN VENTAS (MXP)' OR TIPO='CFDI GLOBALES SIN VENTAS (MXN)'");
                sql.AppendLine("UPDATE #RESUMEN SET ID=16 WHERE TIPO='CFDI GLOBALES SIN VENTAS CANCELADAS (MXP)' OR TIPO='CFDI GLOBALES SIN VENTAS CANCELADAS (MXN)'");
                sql.AppendLine("UPDATE #RESUMEN SET ID=17 WHERE TIPO='CFDI GLOBALES SIN VENTAS (USD)'");
                sql.AppendLine("UPDATE #RESUMEN SET ID=18 WHERE TIPO='CFDI GLOBALES SIN VENTAS CANCELADAS (USD)'");
                sql.AppendLine("");

                // Grand row 99: SUM(SUBTOTAL_MXN) adds the detail rows, since markers have NULL
                // there, and SUM(TOTALES) adds the five markers, since detail rows have NULL
                // there.
                sql.AppendLine("INSERT INTO #RESUMEN (ID,SUBTOTAL_MXN,TOTALES,PORCENTAJE,DIV)");
                sql.AppendLine("SELECT 99,SUM(SUBTOTAL_MXN),SUM(TOTALES),100,1 FROM #RESUMEN");
                sql.AppendLine("");

                // @TOTAL is the sum of the five block totals and the divisor for the percentages.
                sql.AppendLine("SELECT @TOTAL = TOTALES FROM #RESUMEN WHERE ID=99");
                sql.AppendLine("");

                // The cursor visits the five marker rows, the only rows besides row 99 with a
                // TOTALES value.
                sql.AppendLine("DECLARE Cursor_SQL2 CURSOR LOCAL");
                sql.AppendLine("FOR SELECT ID,TOTALES FROM #RESUMEN WHERE TOTALES IS NOT NULL AND ID <>99");
                sql.AppendLine("OPEN Cursor_SQL2");
                sql.AppendLine("FETCH Cursor_SQL2 INTO @ID,@TOTALES");
                sql.AppendLine("WHILE @@FETCH_STATUS=0");
                sql.AppendLine("BEGIN");
                sql.AppendLine("");
                // A block total of 750 against a grand total of 1000 gives 75. A grand total of 0
                // raises a divide-by-zero error; a NULL total gives a NULL percentage.
                sql.AppendLine("	SET @PORCENTAJE = (@TOTALES*100)/@TOTAL;");
                // @ID is FLOAT and holds the stored marker value itself, so 4.1 matches its own
                // row.
                sql.AppendLine("	UPDATE #RESUMEN SET PORCENTAJE= @PORCENTAJE WHERE ID= @ID");
                sql.AppendLine("");
                sql.AppendLine("	FETCH Cursor_SQL2 INTO @ID,@TOTALES");
                sql.AppendLine("END");
                sql.AppendLine("CLOSE Cursor_SQL2");
                sql.AppendLine("DEALLOCATE Cursor_SQL2");
                sql.AppendLine("");
                // Rows come back in display order, with the MONEDA text breaking ties.
                sql.AppendLine("SELECT * FROM #RESUMEN ORDER BY ID,MONEDA");

                sql.AppendLine("");
                // The drops at the end run only when the earlier statements complete; an aborted
                // batch leaves the tables until the session ends.
                sql.AppendLine("DROP TABLE #CONCILIACION_VENTAS_VS_SAT");
                sql.AppendLine("DROP TABLE #LAYOUT_SIN_CFDI");
                sql.AppendLine("DROP TABLE #CFDI_SIN_LAYOUT");
                sql.AppendLine("DROP TABLE #RESUMEN");
                sql.AppendLine("DROP TABLE #RESUMEN_TMP");
                sql.AppendLine("DROP TABLE #CFDI_GLOBALES_SIN_LAYOUT");
                sql.AppendLine("DROP TABLE #LAYOUT_EXCLUIDOS");

                return sql.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.GetStringResumen: " + ex.Message);
            }
        }

        /// <summary>
        /// Gets the string resumen detallado.
        /// </summary>
        /// <returns>Query</returns>
        /// <exception cref="Exception"></exception>
        public string GetStringResumenDetallado()
        {
            try
            {
                // Text builder for the month-by-month summary; the batch expects @FHAINI, @FHAFIN
                // and @TIPOFECHA, the names LoadResumenVentasDet binds, and builds its final
                // SELECT at run time.
                StringBuilder sql = new StringBuilder();

                sql.AppendLine("DECLARE @BOOKREPORTE NVARCHAR(50)");
                sql.AppendLine("DECLARE @SQL NVARCHAR(MAX)");
                sql.AppendLine("DECLARE @CONT INT");
                sql.AppendLine("DECLARE @ANIO INT");
                sql.AppendLine("DECLARE @MES NVARCHAR(50)");
                sql.AppendLine("DECLARE @MESINT INT");
                // @CAMPOSFECHA accumulates the column list of the final SELECT, one USD and one
                // MXN column per month found.
                sql.AppendLine("DECLARE @CAMPOSFECHA NVARCHAR(MAX)");
                sql.AppendLine("DECLARE @CAMPOMXN NVARCHAR(100)");
                sql.AppendLine("DECLARE @CAMPOUSD NVARCHAR(100)");
                sql.AppendLine("");
                // The list starts with ID and TIPO; the month columns are appended in the cursor,
                // the totals after it.
                sql.AppendLine("SET @CAMPOSFECHA ='ID, TIPO'");
                sql.AppendLine("SET @CAMPOMXN =''");
                sql.AppendLine("SET @CAMPOUSD =''");
                sql.AppendLine("SET @CONT =1");
                sql.AppendLine("");
                sql.AppendLine("SET @BOOKREPORTE = (SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ =( SELECT TOP 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ='ReporteVentasDiarias' AND ESTATUS='A' ));");
                sql.AppendLine("");
                // The staging tables repeat those of GetStringResumen with ANIO and MES added, so
                // amounts can be grouped per month.
                sql.AppendLine("CREATE TABLE #CONCILIACION_VENTAS_VS_SAT(ID INT,TIPO NVARCHAR(100),  MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT, ANIO INT,MES INT)");
                sql.AppendLine("CREATE TABLE #LAYOUT_SIN_CFDI(ID INT,TIPO NVARCHAR(100), MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT, ANIO INT,MES INT)");
                sql.AppendLine("CREATE TABLE #CFDI_SIN_LAYOUT(ID INT,TIPO NVARCHAR(100),MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT, ANIO INT,MES INT)");
                sql.AppendLine("CREATE TABLE #CFDI_GLOBALES_SIN_LAYOUT(ID INT,TIPO NVARCHAR(100),MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT, ANIO INT,MES INT)");
                sql.AppendLine("CREATE TABLE #LAYOUT_EXCLUIDOS(ID INT,TIPO NVARCHAR(100),TIPODOCUMENTO NVARCHAR(50), MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT, ANIO INT,MES INT)");
                // ID is INT here: this summary has no subtotal marker rows.
                sql.AppendLine("CREATE TABLE #RESUMEN(ID INT ,TIPO NVARCHAR(100),TOTALREGISTROS INT, MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT, ANIO INT,MES INT)");
                sql.AppendLine("CREATE TABLE #RESUMEN_TMP(ID INT ,TIPO NVARCHAR(100),TIPODOCUMENTO NVARCHAR(50),TOTALREGISTROS INT, MONEDA NVARCHAR(50),SUBTOTAL_USD FLOAT, SUBTOTAL_MXN FLOAT,CANCELADO BIT, ANIO INT,MES INT)");
                // #RESUMENXANIOMES holds one row per ID, TIPO, MONEDA and CANCELADO; the per-month
                // columns are added to it in the cursor.
                sql.AppendLine("CREATE TABLE #RESUMENXANIOMES(ID INT ,TIPO NVARCHAR(100),MONEDA NVARCHAR(50),TOTALREGISTROS INT,ACUMULADO_USD FLOAT,ACUMULADO_MXN FLOAT, CANCELADO BIT)");
                // #MESES lists the distinct year/month pairs the cursor walks.
                sql.AppendLine("CREATE TABLE #MESES(ANIO INT, MES INT)");
                sql.AppendLine("");
                sql.AppendLine("/*Ventas conciliadas x moneda vigentes*/");
                sql.AppendLine("SET @SQL= 'INSERT INTO #CONCILIACION_VENTAS_VS_SAT'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'SELECT 1,''VENTAS CONCILIADAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                // The trailing comma expects the year and month expressions appended next.
                sql.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDA<>''MXN'' AND MONEDA<>''MXP'' THEN Imp_Venta_USD_Tra ELSE 0 END,Imp_Venta_MXP_Tra,0,'+ CHAR(13)");

                // Year and month come from the same date column the WHERE clause filters on:
                // FECHA_FACTURA for 0, FECHA_TIMBRADO for 1.
                sql.AppendLine("IF(@TIPOFECHA=0) BEGIN");
                sql.AppendLine("	SET @SQL= @SQL + 'YEAR(Fecha_Factura),MONTH(Fecha_Factura)'+ CHAR(13)");
                sql.AppendLine("END ELSE BEGIN");
                sql.AppendLine("	IF (@TIPOFECHA=1) BEGIN");
                sql.AppendLine("		SET @SQL= @SQL + 'YEAR(FECHA_TIMBRADO),MONTH(FECHA_TIMBRADO)'+ CHAR(13)");
                sql.AppendLine("	END");
                sql.AppendLine("END");

                // The table name is appended after the year/month pieces, so the statement reads
                // in normal SELECT order.
                sql.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");

                // Same date-range filters as in GetStringResumen, for rows not cancelled.
                sql.AppendLine("IF(@TIPOFECHA=0) BEGIN");
                sql.AppendLine($"	SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0) = 0 AND REPORTE= {Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("END ELSE BEGIN");
                sql.AppendLine("	IF (@TIPOFECHA=1) BEGIN");
                sql.AppendLine($"		SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0) = 0 AND REPORTE= {Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("	END");
                sql.AppendLine("END");

                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                sql.AppendLine("/*Ventas conciliadas x moneda cancelados*/");
                sql.AppendLine("SET @SQL= 'INSERT INTO #CONCILIACION_VENTAS_VS_SAT'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'SELECT 1,''VENTAS CONCILIADAS CANCELADAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDA<>''MXN'' AND MONEDA<>''MXP'' THEN Imp_Venta_USD_Tra ELSE 0 END,Imp_Venta_MXP_Tra,1,'+ CHAR(13)");

                sql.AppendLine("IF(@TIPOFECHA=0) BEGIN");
                sql.AppendLine("	SET @SQL= @SQL + 'YEAR(Fecha_Factura),MONTH(Fecha_Factura)'+ CHAR(13)");
                sql.AppendLine("END ELSE BEGIN");
                sql.AppendLine("	IF (@TIPOFECHA=1) BEGIN");
                sql.AppendLine("		SET @SQL= @SQL + 'YEAR(FECHA_TIMBRADO),MONTH(FECHA_TIMBRADO)'+ CHAR(13)");
                sql.AppendLine("	END");
                sql.AppendLine("END");

                sql.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");

                sql.AppendLine("IF(@TIPOFECHA=0) BEGIN");
                sql.AppendLine($"	SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0) = 1 AND REPORTE= {Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("END ELSE BEGIN");
                sql.AppendLine("	IF (@TIPOFECHA=1)BEGIN");
                sql.AppendLine($"	SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0) = 1 AND REPORTE= {Convert.ToInt32(CLS_Enums_Info.TypeReport.ConciliacionLayoutVsSAT)} AND  DATEADD(dd, DATEDIFF(dd, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("	END");
                sql.AppendLine("END");

                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                sql.AppendLine("/*Insertando ventas conciliadas vigentes y cancelados*/");
                // Rows are grouped per month as well as per label, so a label spanning three
                // months yields three rows.
                sql.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,ANIO,MES)");
                sql.AppendLine("SELECT ID,TIPO,COUNT(TIPO),MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO,ANIO,MES FROM #CONCILIACION_VENTAS_VS_SAT");
                sql.AppendLine("GROUP BY ID,TIPO,MONEDA,CANCELADO,ANIO,MES");
                sql.AppendLine("");

                sql.AppendLine("/*Ventas no conciliadas*/");
                sql.AppendLine("SET @SQL= 'INSERT INTO #LAYOUT_SIN_CFDI'+ CHAR(13)");
                // The LayoutSinSAT block takes year and month from Fecha_Factura whatever
                // @TIPOFECHA is.
                sql.AppendLine("SET @SQL= @SQL + 'SELECT 2,''VENTAS NO CONCILIADAS (''+MONEDA+'')'',MONEDA,CASE WHEN (MONEDA<>''MXN'' AND MONEDA<>''MXP'') THEN IMP_VENTA_USD_TRA ELSE 0 END,IMP_VENTA_MXP_TRA,0,YEAR(Fecha_Factura),MONTH(Fecha_Factura)'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                // Same Folio/Uuid condition as in GetStringLayoutSinCFDI, on FECHA_FACTURA cut to
                // whole days.
                sql.AppendLine($"SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND REPORTE = {Convert.ToInt32(CLS_Enums_Info.TypeReport.LayoutSinSAT)} AND ((ISNULL(Folio_Fiscal,'''')<>'''' OR ISNULL(Uuid_Fiscal,'''')<>'''') OR (ISNULL(Folio_Fiscal,'''')='''' AND ISNULL(Uuid_Fiscal,'''')='''') AND ISNULL(TipoDocumento,'''')=''NA'') AND DATEADD(dd, DATEDIFF(dd, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                sql.AppendLine("/*Insertando ventas sin conciliar*/");
                sql.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,ANIO,MES)");
                sql.AppendLine("SELECT ID,TIPO,COUNT(TIPO),MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO,ANIO,MES FROM #LAYOUT_SIN_CFDI");
                sql.AppendLine("GROUP BY ID,TIPO,MONEDA,CANCELADO,ANIO,MES");
                sql.AppendLine("");

                sql.AppendLine("/*Ventas excluidas*/");
                sql.AppendLine("SET @SQL= 'INSERT INTO #LAYOUT_EXCLUIDOS'+ CHAR(13)");
                // Excluded rows are labelled by trimmed TIPODOCUMENTO and dated by Fecha_Factura.
                sql.AppendLine("SET @SQL= @SQL + 'SELECT 2,''VENTAS EXCLUIDAS (''+RTRIM(LTRIM(TIPODOCUMENTO))+'')'',TIPODOCUMENTO,MONEDA,CASE WHEN (MONEDA<>''MXN'' AND MONEDA<>''MXP'') THEN IMP_VENTA_USD_TRA ELSE 0 END,IMP_VENTA_MXP_TRA,0,YEAR(Fecha_Factura),MONTH(Fecha_Factura)'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                sql.AppendLine($"SET @SQL= @SQL + 'WHERE NUM_DOC >0 AND REPORTE = {Convert.ToInt32(CLS_Enums_Info.TypeReport.LayoutSinSAT)}'+CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL + 'AND (TIPODOCUMENTO=''COBERTURAS'' OR TIPODOCUMENTO=''INICIATIVAS'' OR TIPODOCUMENTO=''SWAPS'' OR TIPODOCUMENTO=''VARIABLES'')'");
                sql.AppendLine("SET @SQL = @SQL + 'AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0,'''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                sql.AppendLine("/*Calculado ventas excluidas*/");
                // As in GetStringResumen, grouping goes through #RESUMEN_TMP because this block
                // also groups by TIPODOCUMENTO.
                sql.AppendLine("INSERT INTO #RESUMEN_TMP (ID,TIPO,TOTALREGISTROS,TIPODOCUMENTO,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,ANIO,MES)");
                sql.AppendLine("SELECT ID,TIPO,COUNT(TIPO),TIPODOCUMENTO,MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO,ANIO,MES FROM #LAYOUT_EXCLUIDOS");
                sql.AppendLine("GROUP BY ID,TIPO,TIPODOCUMENTO,MONEDA,CANCELADO,ANIO,MES");
                sql.AppendLine("");

                sql.AppendLine("/*Insertando ventas excluidas*/");
                // The grouped excluded rows are copied into #RESUMEN with their year and month.
                sql.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,ANIO,MES)");
                sql.AppendLine("SELECT ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,ANIO,MES FROM #RESUMEN_TMP");
                sql.AppendLine("");

                sql.AppendLine("/*CFDI sin ventas conciliadas x moneda vigentes*/");
                sql.AppendLine("SET @SQL= 'INSERT INTO #CFDI_SIN_LAYOUT'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'SELECT 3,''CFDI SIN VENTAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                // The SATSinLayout block is dated by FECHA_TIMBRADO; the USD column takes
                // SUBTOTALSAT unless MONEDASAT is 'MXN'.
                sql.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDASAT<>''MXN'' THEN SUBTOTALSAT ELSE 0 END,SUBTOTALSAT_MXN, 0,YEAR(FECHA_TIMBRADO),MONTH(FECHA_TIMBRADO)'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                sql.AppendLine($"SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0)=0 AND REPORTE= {Convert.ToInt32(CLS_Enums_Info.TypeReport.SATSinLayout)} AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                sql.AppendLine("/*CFDI sin ventas conciliadas x moneda cancelados*/");
                sql.AppendLine("SET @SQL= 'INSERT INTO #CFDI_SIN_LAYOUT'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'SELECT 3,''CFDI SIN VENTAS CANCELADAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDASAT<>''MXN'' THEN SUBTOTALSAT ELSE 0 END,SUBTOTALSAT_MXN, 1,YEAR(FECHA_TIMBRADO),MONTH(FECHA_TIMBRADO)'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                sql.AppendLine($"SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0)=1 AND REPORTE= {Convert.ToInt32(CLS_Enums_Info.TypeReport.SATSinLayout)} AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                // Negative amounts are made positive before grouping, as in GetStringResumen.
                sql.AppendLine("UPDATE #CFDI_SIN_LAYOUT SET SUBTOTAL_MXN = SUBTOTAL_MXN *(-1) WHERE SUBTOTAL_MXN <0");
                sql.AppendLine("UPDATE #CFDI_SIN_LAYOUT SET SUBTOTAL_USD = SUBTOTAL_USD *(-1) WHERE SUBTOTAL_USD <0");
                sql.AppendLine("");

                sql.AppendLine("/*Insertando CFIDI x moneda vegentes y cancelados*/");
                sql.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,ANIO,MES)");
                sql.AppendLine("SELECT ID,TIPO,COUNT(TIPO),MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO,ANIO,MES FROM #CFDI_SIN_LAYOUT");
                sql.AppendLine("GROUP BY ID,TIPO,MONEDA,CANCELADO,ANIO,MES");
                sql.AppendLine("");

                sql.AppendLine("/*CFDI globales sin ventas conciliadas x moneda vigentes*/");
                sql.AppendLine("SET @SQL= 'INSERT INTO #CFDI_GLOBALES_SIN_LAYOUT'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'SELECT 3,''CFDI GLOBALES SIN VENTAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDASAT<>''MXN'' THEN SUBTOTALSAT ELSE 0 END,SUBTOTALSAT_MXN, 0,YEAR(FECHA_TIMBRADO),MONTH(FECHA_TIMBRADO)'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                sql.AppendLine($"SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0)=0 AND REPORTE= {Convert.ToInt32(CLS_Enums_Info.TypeReport.VentasGlobales)} AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                sql.AppendLine("/*CFDI globales sin ventas conciliadas x moneda cancelados*/");
                sql.AppendLine("SET @SQL= 'INSERT INTO #CFDI_GLOBALES_SIN_LAYOUT'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'SELECT 3,''CFDI GLOBALES SIN VENTAS CANCELADAS ''+ ''(''+ MONEDASAT + '')'',MONEDASAT,'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'CASE WHEN MONEDASAT<>''MXN'' THEN SUBTOTALSAT ELSE 0 END,SUBTOTALSAT_MXN, 1,YEAR(FECHA_TIMBRADO),MONTH(FECHA_TIMBRADO)'+ CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'FROM ' +@BOOKREPORTE+CHAR(13)");
                sql.AppendLine($"SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND ISNULL(CANCELADOSAT,0)=1 AND REPORTE= {Convert.ToInt32(CLS_Enums_Info.TypeReport.VentasGlobales)} AND DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                sql.AppendLine("UPDATE #CFDI_GLOBALES_SIN_LAYOUT SET SUBTOTAL_MXN = SUBTOTAL_MXN *(-1) WHERE SUBTOTAL_MXN <0");
                sql.AppendLine("UPDATE #CFDI_GLOBALES_SIN_LAYOUT SET SUBTOTAL_USD = SUBTOTAL_USD *(-1) WHERE SUBTOTAL_USD <0");
                sql.AppendLine("");

                sql.AppendLine("/*Insertando CFDI globales sin conciliar*/");
                sql.AppendLine("INSERT INTO #RESUMEN (ID,TIPO,TOTALREGISTROS,MONEDA,SUBTOTAL_USD,SUBTOTAL_MXN,CANCELADO,ANIO,MES)");
                // The global CFDI rows join #RESUMEN grouped per month like the other blocks.
                sql.AppendLine("SELECT ID,TIPO,COUNT(TIPO),MONEDA,SUM(SUBTOTAL_USD),SUM(SUBTOTAL_MXN),CANCELADO,ANIO,MES FROM #CFDI_GLOBALES_SIN_LAYOUT");
                sql.AppendLine("GROUP BY ID,TIPO,MONEDA,CANCELADO,ANIO,MES");
                sql.AppendLine("");

                // Distinct year/month pairs present in #RESUMEN; the ORDER BY in an INSERT ...
                // SELECT does not fix the stored order, which is why the cursor sorts again.
                sql.AppendLine("INSERT INTO #MESES");
                sql.AppendLine("SELECT DISTINCT ANIO,MES FROM #RESUMEN ORDER BY ANIO,MES ASC");
                sql.AppendLine("");

                // One row per ID, TIPO, MONEDA and CANCELADO with counts and amounts summed across
                // the months.
                sql.AppendLine("INSERT INTO #RESUMENXANIOMES (ID,TIPO,MONEDA, TOTALREGISTROS,ACUMULADO_USD,ACUMULADO_MXN,CANCELADO)");
                sql.AppendLine("SELECT DISTINCT ID,TIPO,MONEDA,SUM(TOTALREGISTROS),");
                // The USD accumulation is the summed SUBTOTAL_USD for currencies other than 'MXP'
                // and 'MXN', and 0 for those two.
                sql.AppendLine("CASE WHEN (MONEDA<>'MXP' AND MONEDA<>'MXN') THEN SUM(SUBTOTAL_USD) ELSE SUM(0) END,SUM(SUBTOTAL_MXN), CANCELADO FROM #RESUMEN");
                sql.AppendLine("GROUP BY ID,TIPO,MONEDA,CANCELADO");
                sql.AppendLine("");

                // The cursor maps the month number to its Spanish name and also returns the
                // number, so the name builds column names while the number matches #RESUMEN.MES.
                sql.AppendLine("DECLARE #MESES CURSOR LOCAL");
                sql.AppendLine("FOR SELECT ANIO,");
                sql.AppendLine("CASE");
                sql.AppendLine("	WHEN MES=1 THEN 'ENERO' WHEN MES=2 THEN 'FEBRERO' WHEN MES=3 THEN 'MARZO' WHEN MES=4 THEN 'ABRIL' WHEN MES=5 THEN 'MAYO' WHEN MES=6 THEN 'JUNIO'");
                sql.AppendLine("	WHEN MES=7 THEN 'JULIO' WHEN MES=8 THEN 'AGOSTO' WHEN MES=9 THEN 'SEPTIEMBRE' WHEN MES=10 THEN 'OCTUBRE' WHEN MES=11 THEN 'NOVIEMBRE' WHEN MES=12 THEN 'DICIEMBRE' END,MES ");
                sql.AppendLine("	FROM #MESES  ORDER BY ANIO,MES ASC");
                // Fetch order of the three values: year, month name, month number.
                sql.AppendLine("OPEN #MESES FETCH NEXT FROM #MESES INTO @ANIO,@MES,@MESINT");
                sql.AppendLine("WHILE @@FETCH_STATUS = 0 BEGIN");
                sql.AppendLine("");
                // Month 3 of a given year yields the column names MARZO_<year>_USD and
                // MARZO_<year>_MXN.
                sql.AppendLine("	SET @CAMPOUSD= CAST(@MES AS NVARCHAR(50))+'_'+CAST(@ANIO AS NVARCHAR(50))+'_USD'");
                sql.AppendLine("	SET @CAMPOMXN= CAST(@MES AS NVARCHAR(50))+'_'+CAST(@ANIO AS NVARCHAR(50))+'_MXN'");
                sql.AppendLine("");
                // Column names come from data, so the ALTER TABLE must be dynamic SQL. Adding a
                // nullable column with a default leaves existing rows NULL, which is why the final
                // list wraps each month column in ISNULL.
                sql.AppendLine("	SET @SQL='ALTER TABLE #RESUMENXANIOMES '+ CHAR(13)");
                sql.AppendLine("	SET @SQL= @SQL + 'ADD '+ @CAMPOUSD +' FLOAT DEFAULT 0' + CHAR(13)");
                sql.AppendLine("	EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                sql.AppendLine("	SET @SQL='ALTER TABLE #RESUMENXANIOMES '+ CHAR(13)");
                sql.AppendLine("	SET @SQL= @SQL + 'ADD '+ @CAMPOMXN +' FLOAT DEFAULT 0'+ CHAR(13)");
                sql.AppendLine("	EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                // The USD column is filled from the #RESUMEN row for the same ID, TIPO, MONEDA,
                // CANCELADO, year and month; rows with no match keep NULL.
                sql.AppendLine("	SET @SQL='UPDATE  R1 '+ CHAR(13)");
                sql.AppendLine("	SET @SQL= @SQL + 'SET R1.'+ @CAMPOUSD +'  = R2.SUBTOTAL_USD '+ CHAR(13)");
                sql.AppendLine("	SET @SQL= @SQL + 'FROM #RESUMENXANIOMES R1  '+ CHAR(13)");
                // ISNULL(MONEDA,'') on both sides lets a NULL currency match a NULL currency,
                // which a plain equality would not.
                sql.AppendLine("	SET @SQL= @SQL + 'INNER JOIN #RESUMEN R2 ON R1.ID  = R2.ID AND R2.TIPO = R1.TIPO AND ISNULL(R2.MONEDA,'''') = ISNULL(R1.MONEDA,'''')'+ CHAR(13)");
                // The month is compared by number (@MESINT), since #RESUMEN.MES holds numbers and
                // @MES holds the name.
                sql.AppendLine("	SET @SQL= @SQL + 'WHERE R2.CANCELADO= R1.CANCELADO AND R2.ANIO='+ CAST(@ANIO AS NVARCHAR(50)) +' AND R2.MES='+CAST(@MESINT AS NVARCHAR(50))+ CHAR(13)");
                sql.AppendLine("	EXECUTE SP_EXECUTESQL @SQL	");
                sql.AppendLine("");

                sql.AppendLine("	SET @SQL='UPDATE  R1 '+ CHAR(13)");
                sql.AppendLine("	SET @SQL= @SQL + 'SET R1.'+ @CAMPOMXN +' = R2.SUBTOTAL_MXN '+ CHAR(13)");
                sql.AppendLine("	SET @SQL= @SQL + 'FROM #RESUMENXANIOMES R1 '+ CHAR(13)");
                sql.AppendLine("	SET @SQL= @SQL + 'INNER JOIN #RESUMEN R2 ON R1.ID = R2.ID AND R2.TIPO = R1.TIPO AND ISNULL(R2.MONEDA,'''') = ISNULL(R1.MONEDA,'''')  '+ CHAR(13)");
                sql.AppendLine("	SET @SQL= @SQL + 'WHERE R2.CANCELADO= R1.CANCELADO AND R2.ANIO='+ CAST(@ANIO AS NVARCHAR(50)) +' AND R2.MES='+CAST(@MESINT AS NVARCHAR(50))+ CHAR(13)");
                sql.AppendLine("	EXECUTE SP_EXECUTESQL @SQL	");
                sql.AppendLine("");

                // Appends both month columns wrapped in ISNULL(...,0), so months without data show
                // 0 in the result.
                sql.AppendLine("	SET @CAMPOSFECHA = @CAMPOSFECHA +',ISNULL('+  @CAMPOUSD + ',0) AS '+@CAMPOUSD+',ISNULL(' +@CAMPOMXN +',0) AS '+@CAMPOMXN");
                // Both names are cleared before the next fetch fills them again.
                sql.AppendLine("	SET @CAMPOUSD= ''");
                sql.AppendLine("	SET @CAMPOMXN= ''");
                // Moves to the next year/month; the loop ends when FETCH finds no more rows.
                sql.AppendLine("");sql.AppendLine("FETCH NEXT FROM #MESES INTO @ANIO,@MES,@MESINT");
                sql.AppendLine("END");
                sql.AppendLine("CLOSE #MESES");
                sql.AppendLine("DEALLOCATE #MESES");

                sql.AppendLine("");
                // The renumbering runs after the month columns are filled, because those updates
                // join on ID and need the block IDs still shared by #RESUMEN and #RESUMENXANIOMES.
                // Labels are matched as exact text, as in GetStringResumen.
                sql.AppendLine("UPDATE #RESUMENXANIOMES SET ID=1 WHERE TIPO='VENTAS CONCILIADAS (MXN)' OR TIPO='CFDI SIN LAYOUT (MXN)'");
                sql.AppendLine("UPDATE #RESUMENXANIOMES SET ID=2 WHERE TIPO='VENTAS CONCILIADAS CANCELADAS (MXN)' OR TIPO='CFDI SIN LAYOUT (MXN)'");
                sql.AppendLine("UPDATE #RESUMENXANIOMES SET ID=3 WHERE TIPO='VENTAS CONCILIADAS (USD)'");
                sql.AppendLine("UPDATE #RESUMENXANIOMES SET ID=4 WHERE TIPO='VENTAS CONCILIADAS CANCELADAS (USD)'");
                sql.AppendLine("UPDATE #RESUMENXANIOMES SET ID=5 WHERE TIPO='VENTAS NO CONCILIADAS (MXP)' OR TIPO='VENTAS NO CONCILIADAS (MXN)'");
                sql.AppendLine("UPDATE #RESUMENXANIOMES SET ID=6 WHERE TIPO='VENTAS NO CONCILIADAS (USD)'");
                sql.AppendLine("UPDATE #RESUMENXANIOMES SET ID=7 WHERE TIPO='VENTAS EXCLUIDAS (COBERTURAS)'");
                sql.AppendLine("UPDATE #RESUMENXANIOMES SET ID=8 WHERE TIPO='VENTAS EXCLUIDAS (INICIATIVAS)'");
                sql.AppendLine("UPDATE #RESUMENXANIOMES SET ID=9 WHERE TIPO='VENTAS EXCLUIDAS (SWAPS)'");
                sql.AppendLine("UPDATE #RESUMENXANIOMES SET ID=10 WHERE TIPO='VENTAS EXCLUIDAS (VARIABLES)'");
                sql.AppendLine("UPDATE #RESUMENXANIOMES SET ID=11 WHERE TIPO='CFDI SIN VENTAS (MXP)' OR TIPO='CFDI SIN VENTAS (MXN)'");
                sql.AppendLine("UPDATE #RESUMENXANIOMES SET ID=12 WHERE TIPO='CFDI SIN VENTAS CANCELADAS (MXP)' OR TIPO='CFDI SIN VENTAS CANCELADAS (MXN)'");
                sql.AppendLine("UPDATE #RESUMENXANIOMES SET ID=13 WHERE TIPO='CFDI SIN VENTAS (USD)'");
                sql.AppendLine("UPDATE #RESUMENXANIOMES SET ID=14 WHERE TIPO='CFDI SIN VENTAS CANCELADAS (USD)'");
                sql.AppendLine("UPDATE #RESUMENXANIOMES SET ID=15 WHERE TIPO='CFDI GLOBALES SIN VENTAS (MXP)' OR TIPO='CFDI GLOBALES SIN VENTAS (MXN)'");
                sql.AppendLine("UPDATE #RESUMENXANIOMES SET ID=16 WHERE TIPO='CFDI GLOBALES SIN VENTAS CANCELADAS (MXP)' OR TIPO='CFDI GLOBALES SIN VENTAS CANCELADAS (MXN)'");
                sql.AppendLine("UPDATE #RESUMENXANIOMES SET ID=17 WHERE TIPO='CFDI GLOBALES SIN VENTAS (USD)'");
                sql.AppendLine("UPDATE #RESUMENXANIOMES SET ID=18 WHERE TIPO='CFDI GLOBALES SIN VENTAS CANCELADAS (USD)'");
                sql.AppendLine("");

                // The accumulated columns and the totals close the list, after the month columns.
                sql.AppendLine("SET @CAMPOSFECHA =@CAMPOSFECHA +',TOTALREGISTROS,ACUMULADO_USD,ACUMULADO_MXN, CANCELADO'");
                // The column set depends on the months found, so the final SELECT is built and run
                // as dynamic SQL; rows come back in ID order only.
                sql.AppendLine("SET @SQL='SELECT '+@CAMPOSFECHA+' FROM #RESUMENXANIOMES ORDER BY ID'");
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL	");
                sql.AppendLine("");
                // Drops the working tables; an aborted batch leaves them until the session ends.
                sql.AppendLine("DROP TABLE #CONCILIACION_VENTAS_VS_SAT");
                sql.AppendLine("DROP TABLE #LAYOUT_SIN_CFDI");
                sql.AppendLine("DROP TABLE #CFDI_SIN_LAYOUT");
                sql.AppendLine("DROP TABLE #CFDI_GLOBALES_SIN_LAYOUT");
                sql.AppendLine("DROP TABLE #LAYOUT_EXCLUIDOS");
                sql.AppendLine("DROP TABLE #MESES");
                sql.AppendLine("DROP TABLE #RESUMEN");
                sql.AppendLine("DROP TABLE #RESUMEN_TMP");
                sql.AppendLine("DROP TABLE #RESUMENXANIOMES");

                return sql.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.GetStringResumenDetallado: " + ex.Message);
            }
        }

        /// <summary>
        /// Gets the string layout excluidos.
        /// </summary>
        /// <returns>Query</returns>
        /// <exception cref="Exception"></exception>
        public string GetStringLayoutExcluidos()
        {
            try
            {
                StringBuilder sql = new StringBuilder();

                sql.AppendLine("DECLARE @BOOKREPORTE NVARCHAR(50)");
                sql.AppendLine("DECLARE @SQL NVARCHAR(MAX)");
                sql.AppendLine("");
                // Same run-time lookup of the book table as in the other scripts.
                sql.AppendLine("SET @BOOKREPORTE = (SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ =( SELECT TOP 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ='ReporteVentasDiarias' AND ESTATUS='A' ));");
                sql.AppendLine("");
                // Column order must match the select list below, because the insert into #TMP is
                // positional.
                sql.AppendLine("CREATE TABLE #TMP (NOMBRE_ENTIDAD NVARCHAR (MAX), CUENTA NVARCHAR (50), RFC NVARCHAR (50), DEPOSITO_CLIENTE NVARCHAR (500), CLIENTE NVARCHAR (500), ID_CLIENTE NVARCHAR (50), ORDEN_VENTA NVARCHAR (50), FOLIO_FISCAL NVARCHAR (50), UUID_FISCAL NVARCHAR (50),");
                sql.AppendLine("FACTURA NVARCHAR (100), RAZON_NC NVARCHAR (50), DESC_RAZON_NC NVARCHAR (500), PERIODO NVARCHAR (50), CVE_PLANTA NVARCHAR (50), MONEDA NVARCHAR (50), TC_FACTURA FLOAT, IMP_FACT_IMP FLOAT, IMP_VENTA_MXP_TRA FLOAT, IMP_VENTA_USD_TRA FLOAT, FOLIO NVARCHAR (50), SERIE NVARCHAR (50), FECHA_FACTURA DATETIME,REPORTE INT, TIPODOCUMENTO NVARCHAR(50),VENTA_GLOBAL NVARCHAR(2))");
                sql.AppendLine("");
                sql.AppendLine("SET @SQL = 'INSERT INTO #TMP'+ CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL +'SELECT NOMBRE_ENTIDAD, CUENTA, RFC,'+ CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL +'DEPOSITO_CLIENTE, CLIENTE, ID_CLIENTE, ORDEN_VENTA, FOLIO_FISCAL, UUID_FISCAL, FACTURA, RAZON_NC, DESC_RAZON_NC, PERIODO,CVE_PLANTA,'+ CHAR(13) ");
                sql.AppendLine("SET @SQL = @SQL +'MONEDA, TC_FACTURA, IMP_FACT_IMP FLOAT, IMP_VENTA_MXP_TRA FLOAT, IMP_VENTA_USD_TRA, FOLIO, SERIE, FECHA_FACTURA,REPORTE, TIPODOCUMENTO,VENTA_GLOBAL'+ CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL + 'FROM ' +@BOOKREPORTE + CHAR(13) ");
                // Rows of the LayoutSinSAT report with a positive NUM_DOC.
                sql.AppendLine($"SET @SQL = @SQL + 'WHERE  NUM_DOC>0 AND REPORTE ={Convert.ToInt32(CLS_Enums_Info.TypeReport.LayoutSinSAT)}'+ CHAR(13)");
                // The same four TipoDocumento values the summaries file under VENTAS EXCLUIDAS;
                // the closing ')' keeps the next 'AND' a separate token.
                sql.AppendLine("SET @SQL = @SQL + 'AND (TipoDocumento=''COBERTURAS'' OR TipoDocumento=''INICIATIVAS'' OR TipoDocumento=''SWAPS'' OR TipoDocumento=''VARIABLES'')'");
                // The range is checked on FECHA_FACTURA cut to whole days, with @FHAINI and
                // @FHAFIN supplied by whoever runs the batch.
                sql.AppendLine("SET @SQL = @SQL + 'AND DATEADD(dd, DATEDIFF(dd, 0, FECHA_FACTURA), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0,'''+CONVERT(VARCHAR,@FHAINI,121)+'''), 0) and DATEADD(dd, DATEDIFF(dd, 0, '''+CONVERT(VARCHAR,@FHAFIN,121)+'''), 0)'");
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");
                sql.AppendLine("SELECT * FROM #TMP");
                sql.AppendLine("");
                sql.AppendLine("DROP TABLE #TMP");
                return sql.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.GetStringLayoutExcluidos: " + ex.Message);
            }
        }

        /// <summary>
        /// Loads the ventas vsSAT.
        /// </summary>
        /// <param name="FHAINI">The fhaini.</param>
        /// <param name="FHAFIN">The FHAFIN.</param>
        /// <param name="TipoFecha">The tipo fecha.</param>
        /// <param name="Procedure">The procedure.</param>
        /// <returns>DataTable</returns>
        /// <exception cref="Exception"></exception>
        public DataTable LoadVentasVSSAT(string FHAINI, string FHAFIN, CLS_Enums_Info.DateType TipoFecha, string Procedure)
        {
            try
            {
                // Parameters are bound by name, so these keys have to match the parameters the
                // procedure declares.
                Hashtable ht = new Hashtable();
                // The dates go in as the caller's strings; their format is whatever the procedure
                // accepts.
                ht.Add("@FHAINI", FHAINI);
                ht.Add("@FHAFIN", FHAFIN);
                // The DateType value becomes its number, which the scripts here test as 0 for
                // invoice date and 1 for stamp date.
                ht.Add("@TIPOFECHA", Convert.ToInt32(TipoFecha));
                // The DataTable from SqlHelper is returned as is; failures are rewrapped with this
                // method's prefix.
                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.LoadVentasVSSAT: " + ex.Message);
            }
        }

        /// <summary>
        /// Loads the ventas sin cfdi.
        /// </summary>
        /// <param name="FHAINI">The fhaini.</param>
        /// <param name="FHAFIN">The FHAFIN.</param>
        /// <param name="Procedure">The procedure.</param>
        /// <returns>DataTable</returns>
        /// <exception cref="Exception"></exception>
        public DataTable LoadVentasSinCFDI(string FHAINI, string FHAFIN, string Procedure)
        {
            try
            {
                // Binds the date range with no @TIPOFECHA, matching GetStringLayoutSinCFDI, which
                // filters on FECHA_FACTURA alone.
                Hashtable ht = new Hashtable();
                ht.Add("@FHAINI", FHAINI);
                ht.Add("@FHAFIN", FHAFIN);
                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.LoadVentasSinCFDI: " + ex.Message);
            }
        }

        /// <summary>
        /// Loads the cfdi sin ventas.
        /// </summary>
        /// <param name="FHAINI">The fhaini.</param>
        /// <param name="FHAFIN">The FHAFIN.</param>
        /// <param name="Procedure">The procedure.</param>
        /// <returns>DataTable</returns>
        /// <exception cref="Exception"></exception>
        public DataTable LoadCFDISinVentas(string FHAINI, string FHAFIN, string Procedure)
        {
            try
            {
                // Binds the date range with no @TIPOFECHA; GetStringCFDISinLayout filters on
                // FECHA_TIMBRADO alone.
                Hashtable ht = new Hashtable();
                ht.Add("@FHAINI", FHAINI);
                ht.Add("@FHAFIN", FHAFIN);
                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.LoadCFDISinVentas: " + ex.Message);
            }
        }

        /// <summary>
        /// Loads the resumen ventas.
        /// </summary>
        /// <param name="FHAINI">The fhaini.</param>
        /// <param name="FHAFIN">The FHAFIN.</param>
        /// <param name="TipoFecha">The tipo fecha.</param>
        /// <param name="Procedure">The procedure.</param>
        /// <returns>DataTable</returns>
        /// <exception cref="Exception"></exception>
        public DataTable LoadResumenVentas(string FHAINI, string FHAFIN, CLS_Enums_Info.DateType TipoFecha, string Procedure)
        {
            try
            {
                // Same three parameters as LoadVentasVSSAT; GetStringResumen reads @TIPOFECHA in
                // its first block.
                Hashtable ht = new Hashtable();
                ht.Add("@FHAINI", FHAINI);
                ht.Add("@FHAFIN", FHAFIN);
                ht.Add("@TIPOFECHA", Convert.ToInt32(TipoFecha));
                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.LoadResumenVentas: " + ex.Message);
            }
        }

        /// <summary>
        /// Loads the cfdi sin ventas globales.
        /// </summary>
        /// <param name="FHAINI">The fhaini.</param>
        /// <param name="FHAFIN">The FHAFIN.</param>
        /// <param name="Procedure">The procedure.</param>
        /// <returns>DataTable</returns>
        /// <exception cref="Exception"></exception>
        public DataTable LoadCFDISinVentasGlobales(string FHAINI, string FHAFIN, string Procedure)
        {
            try
            {
                // Binds the date range with no @TIPOFECHA, as GetStringGlobalSales uses
                // FECHA_TIMBRADO alone.
                Hashtable ht = new Hashtable();
                ht.Add("@FHAINI", FHAINI);
                ht.Add("@FHAFIN", FHAFIN);
                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.LoadCFDISinVentas: " + ex.Message);
            }
        }

        /// <summary>
        /// Loads the ventas excluidas.
        /// </summary>
        /// <param name="FHAINI">The fhaini.</param>
        /// <param name="FHAFIN">The FHAFIN.</param>
        /// <param name="Procedure">The procedure.</param>
        /// <returns>DataTable</returns>
        /// <exception cref="Exception"></exception>
        public DataTable LoadVentasExcluidas(string FHAINI, string FHAFIN, string Procedure)
        {
            try
            {
                // Binds the date range with no @TIPOFECHA; GetStringLayoutExcluidos filters on
                // FECHA_FACTURA alone.
                Hashtable ht = new Hashtable();
                ht.Add("@FHAINI", FHAINI);
                ht.Add("@FHAFIN", FHAFIN);
                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.LoadVentasSinCFDI: " + ex.Message);
            }
        }

        /// <summary>
        /// Loads the resumen ventas deta.
        /// </summary>
        /// <param name="FHAINI">The fhaini.</param>
        /// <param name="FHAFIN">The FHAFIN.</param>
        /// <param name="TipoFecha">The tipo fecha.</param>
        /// <param name="Procedure">The procedure.</param>
        /// <returns>DataTable</returns>
        /// <exception cref="Exception"></exception>
        public DataTable LoadResumenVentasDet(string FHAINI, string FHAFIN, CLS_Enums_Info.DateType TipoFecha, string Procedure)
        {
            try
            {
                // Same three parameters as LoadResumenVentas; GetStringResumenDetallado reads
                // @TIPOFECHA to pick both the filter date and the year/month columns.
                Hashtable ht = new Hashtable();
                ht.Add("@FHAINI", FHAINI);
                ht.Add("@FHAFIN", FHAFIN);
                ht.Add("@TIPOFECHA", Convert.ToInt32(TipoFecha));
                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.LoadResumenVentas: " + ex.Message);
            }
        }

        /// <summary>
        /// Loads the visor ingresos.
        /// </summary>
        /// <param name="FHAINI">The fhaini.</param>
        /// <param name="FHAFIN">The FHAFIN.</param>
        /// <param name="Procedure">The procedure.</param>
        /// <returns>DataTable</returns>
        /// <exception cref="Exception"></exception>
        public DataTable LoadVisorIngresos(string FHAINI, string FHAFIN, string Procedure)
        {
            try
            {
                // Unlike the other Load methods, the dates are bound as @FHA_INIT and @FHA_END.
                Hashtable ht = new Hashtable();
                // The end date uses @FHA_END, the name the AuditaNET scripts also use.
                ht.Add("@FHA_INIT", FHAINI);
                ht.Add("@FHA_END", FHAFIN);
                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.LoadVisorIngresos: " + ex.Message);
            }
        }

        /// <summary>
        /// Gets the visor audita net.
        /// </summary>
        /// <param name="TypeCFDI">The type CFDI.</param>
        /// <param name="Origin">The origin.</param>
        /// <param name="FHAINI">The fhaini.</param>
        /// <param name="FHAFIN">The FHAFIN.</param>
        /// <param name="Modulo">The modulo.</param>
        /// <param name="Procedure">The procedure.</param>
        /// <returns>DataTable</returns>
        /// <exception cref="Exception"></exception>
        public DataTable GetVisorAuditaNET(CLS_Enums_Info.TypeCFDI TypeCFDI, CLS_Enums_Info.Origin Origin, string FHAINI, string FHAFIN, CLS_Enums_Info.Modulo Modulo, string Procedure)
        {
            try
            {
                // Five parameters under the names the AuditaNET scripts read: @TIPO, @ORIGEN,
                // @FHA_INIT, @FHA_END and @MODULO.
                Hashtable ht = new Hashtable();
                // Enum ToString gives the member name, so @TIPO and @ORIGEN receive text; a value
                // with no named member gives its number as text.
                ht.Add("@TIPO", TypeCFDI.ToString());
                ht.Add("@ORIGEN", Origin.ToString());
                ht.Add("@FHA_INIT", FHAINI);
                ht.Add("@FHA_END", FHAFIN);
                // Modulo is sent as its number, unlike TypeCFDI and Origin.
                ht.Add("@MODULO", Convert.ToInt32(Modulo));
                // Returns the procedure's table; errors are rewrapped with this method's name.
                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.GetVisorAuditaNET: " + ex.Message);
            }
        }

        /// <summary>
        /// Gets the string resumen visor audita net.
        /// </summary>
        /// <returns>Query</returns>
        /// <exception cref="Exception"></exception>
        public string GetStringResumenVisorAuditaNET()
        {
            try
            {
                StringBuilder sql = new StringBuilder();

                // Expects @TIPO, @ORIGEN, @FHA_INIT, @FHA_END and @MODULO, the names bound by
                // GetResumenAuditaNET. Errors are caught, PRINTed and then raised again to the
                // caller.
                sql.AppendLine("BEGIN TRY");
                // INSERT ... EXEC below names no columns, so this column order has to match the
                // result set of usp_RPT_RPT_VISOR_SAT_COMMON_2 position by position.
                sql.AppendLine("    CREATE TABLE #TMP(MODULOSATELITE NVARCHAR(50), ID numeric (9, 0), ORIGEN NVARCHAR(50),TIPO NVARCHAR(50), RS NVARCHAR(MAX), RFC NVARCHAR(50),");
                sql.AppendLine("    UUID NVARCHAR(50), MES NVARCHAR(50), ANIO INT,	FECHAFACTURACION DATETIME,FECHATIMBRADO DATETIME,SERIE NVARCHAR(50), MESFACTSORT NVARCHAR(50), CANCELADO BIT, ESTATUSCFDI NVARCHAR(50), TIPOCAMBIO FLOAT, IVA FLOAT, SUBTOTAL FLOAT,");
                sql.AppendLine("    TOTAL FLOAT, DESCUENTO FLOAT, RET_ISR FLOAT, RET_IVA FLOAT, RET_IEPS FLOAT, TRAS_IVA FLOAT, TRAS_IEPS FLOAT)");
                sql.AppendLine("    ");
                // The procedure's rows go into #TMP so they can be grouped per year and period
                // afterwards.
                sql.AppendLine("    INSERT INTO #TMP");
                // Passes through the five parameters the caller binds, plus one extra argument.
                sql.AppendLine("    EXEC usp_RPT_RPT_VISOR_SAT_COMMON_2 @TIPO, @ORIGEN, @FHA_INIT,@FHA_END, @MODULO,''");
                sql.AppendLine("    ");
                // One output row per ANIO and MESFACTSORT pair, renamed EJERCICIO and PERIODO.
                sql.AppendLine("    SELECT ANIO AS EJERCICIO, MESFACTSORT AS PERIODO,");
                // Counts rows with CANCELADO 0 and 1; a NULL CANCELADO matches neither CASE and is
                // counted in neither column.
                sql.AppendLine("    SUM(CASE WHEN CANCELADO = 0 THEN 1 ELSE 0 END) AS VIGENTES,");
                sql.AppendLine("    SUM(CASE WHEN CANCELADO = 1 THEN 1 ELSE 0 END) AS CANCELADOS,");
                // CFDI_TOTAL is the two counts added, so rows with NULL CANCELADO are left out of
                // it as well.
                sql.AppendLine("    (SUM(CASE WHEN CANCELADO = 0 THEN 1 ELSE 0 END)+SUM(CASE WHEN CANCELADO = 1 THEN 1 ELSE 0 END)) AS CFDI_TOTAL,");
                // Amounts come from non-cancelled rows alone: two rows of 100 and 50 plus a
                // cancelled 70 give VIGENTES 2, CANCELADOS 1, CFDI_TOTAL 3, SUBTOTAL 150.
                sql.AppendLine("    SUM(CASE WHEN  CANCELADO = 0 THEN SUBTOTAL ELSE 0 END) AS SUBTOTAL,");
                sql.AppendLine("    SUM(CASE WHEN  CANCELADO = 0 THEN DESCUENTO ELSE 0 END) AS DESCUENTO,");
                sql.AppendLine("    SUM(CASE WHEN  CANCELADO = 0 THEN RET_ISR ELSE 0 END) AS RET_ISR,");
                sql.AppendLine("    SUM(CASE WHEN  CANCELADO = 0 THEN RET_IVA ELSE 0 END) AS RET_IVA ,");
                sql.AppendLine("    SUM(CASE WHEN  CANCELADO = 0 THEN RET_IEPS ELSE 0 END) AS RET_IEPS,");
                // RET_TOTAL is the sum of the three retention sums; a NULL amount in a row adds
                // nothing to its SUM.
                sql.AppendLine("    (SUM(CASE WHEN  CANCELADO = 0 THEN RET_ISR ELSE 0 END) +");
                sql.AppendLine("    SUM(CASE WHEN  CANCELADO = 0 THEN RET_IVA ELSE 0 END) +");
                sql.AppendLine("    SUM(CASE WHEN  CANCELADO = 0 THEN RET_IEPS ELSE 0 END)) AS RET_TOTAL,");
                sql.AppendLine("    SUM(CASE WHEN  CANCELADO = 0 THEN TRAS_IVA ELSE 0 END) AS TRAS_IVA, ");
                sql.AppendLine("    SUM(CASE WHEN  CANCELADO = 0 THEN TRAS_IEPS ELSE 0 END) AS TRAS_IEPS,");
                sql.AppendLine("    (SUM(CASE WHEN  CANCELADO = 0 THEN TRAS_IVA ELSE 0 END) +");
                sql.AppendLine("    SUM(CASE WHEN  CANCELADO = 0 THEN TRAS_IEPS ELSE 0 END) ) AS TRAS_TOTAL");
                sql.AppendLine("    FROM #TMP");
                // Grouping and ordering use MESFACTSORT, the column the procedure supplies for
                // sorting periods.
                sql.AppendLine("    GROUP BY ANIO,MESFACTSORT");
                sql.AppendLine("    ORDER BY EJERCICIO,PERIODO");
                sql.AppendLine("    ");
                // Reached only when the statements above succeed; on error the CATCH block runs
                // and #TMP is left until the session ends.
                sql.AppendLine("    DROP TABLE #TMP");
                sql.AppendLine("END TRY  ");
                // The CATCH block does not drop #TMP.
                sql.AppendLine("BEGIN CATCH");
                sql.AppendLine("PRINT('(' + CAST(ERROR_NUMBER() AS NVARCHAR) + ') ' + ERROR_MESSAGE())");
                sql.AppendLine("DECLARE @ERRMSG NVARCHAR(4000)");
                // The message is built as "(<error number>) <message>"; severity 16 makes
                // RAISERROR an error the client receives as an exception.
                sql.AppendLine("SET @ERRMSG = '(' + CAST(ERROR_NUMBER() AS NVARCHAR) + ') ' + ERROR_MESSAGE()");
                sql.AppendLine("RAISERROR(@ERRMSG, 16, 1)");
                sql.AppendLine("END CATCH");

                return sql.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.GetStringResumenVisorAuditaNET: " + ex.Message);
            }
        }

        /// <summary>
        /// Gets the resumen audita net.
        /// </summary>
        /// <param name="TypeCFDI">The type CFDI.</param>
        /// <param name="Origin">The origin.</param>
        /// <param name="FHAINI">The fhaini.</param>
        /// <param name="FHAFIN">The FHAFIN.</param>
        /// <param name="Modulo">The modulo.</param>
        /// <param name="Procedure">The procedure.</param>
        /// <returns>DataTable</returns>
        /// <exception cref="Exception"></exception>
        public DataTable GetResumenAuditaNET(CLS_Enums_Info.TypeCFDI TypeCFDI, CLS_Enums_Info.Origin Origin, string FHAINI, string FHAFIN, CLS_Enums_Info.Modulo Modulo, string Procedure)
        {
            try
            {
                // Same parameter names and conversions as GetVisorAuditaNET, which the script from
                // GetStringResumenVisorAuditaNET reads.
                Hashtable ht = new Hashtable();
                ht.Add("@TIPO", TypeCFDI.ToString());
                ht.Add("@ORIGEN", Origin.ToString());
                ht.Add("@FHA_INIT", FHAINI);
                ht.Add("@FHA_END", FHAFIN);
                ht.Add("@MODULO", Convert.ToInt32(Modulo));
                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.GetResumenAuditaNET: " + ex.Message);
            }
        }

        /// <summary>
        /// Gets the string resumen ventas mes.
        /// </summary>
        /// <returns>Query</returns>
        /// <exception cref="Exception"></exception>
        public string GetStringResumenVentasMes()
        {
            try
            {
                StringBuilder sql = new StringBuilder();

                // Text builder that reads the book table and the visor procedure; the batch
                // expects @TIPO, @ORIGEN, @FHA_INIT, @FHA_END and @MODULO, the names
                // LoadResumenVentasMes binds.
                sql.AppendLine("DECLARE @BOOKREPORTE NVARCHAR(50)");
                sql.AppendLine("DECLARE @SQL NVARCHAR(MAX)");
                sql.AppendLine("");
                // Same lookup as the other scripts, with the book name in upper case; whether it
                // matches depends on the database collation.
                sql.AppendLine("SET @BOOKREPORTE = (SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ =( SELECT TOP 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ='REPORTEVENTASDIARIAS' AND ESTATUS='A' ))");
                sql.AppendLine("");
                // ESTATUS_VENTA is last and left out of the INSERT column list below, so it starts
                // NULL.
                sql.AppendLine("CREATE TABLE #TMP(MODULOSATELITE NVARCHAR(50), ID numeric (9, 0), ORIGEN NVARCHAR(50),TIPO NVARCHAR(50), RS NVARCHAR(MAX), RFC NVARCHAR(50),");
                sql.AppendLine("UUID NVARCHAR(50), MES NVARCHAR(50), ANIO INT,	FECHAFACTURACION DATETIME,FECHATIMBRADO DATETIME, SERIE NVARCHAR(50), MESFACTSORT NVARCHAR(50), CANCELADO BIT, ESTATUSCFDI NVARCHAR(50), TIPOCAMBIO FLOAT, IVA FLOAT, SUBTOTAL FLOAT,");
                sql.AppendLine("TOTAL FLOAT, DESCUENTO FLOAT, RET_ISR FLOAT, RET_IVA FLOAT, RET_IEPS FLOAT, TRAS_IVA FLOAT, TRAS_IEPS FLOAT, ESTATUS_VENTA NVARCHAR(100))");
                // One row per UUIDSAT and REPORTE pair from the book, with the earliest invoice
                // date and the summed sales amount.
                sql.AppendLine("CREATE TABLE #TMPUUID (UUID NVARCHAR(50), REPORTE INT, FECHAVENTA DATETIME, TOTAL FLOAT)");
                // #RESUMEN is filled by position from the grouped SELECT below; its twelve columns
                // must keep that order.
                sql.AppendLine("CREATE TABLE #RESUMEN (EJERCICIO INT, PERIODO NVARCHAR(50), SUBTOTALSAT FLOAT, DIFERENCIA FLOAT, CONCILIADOVISOR FLOAT,NOCONCILIADOVISOR FLOAT, VENTAGLOBALABIERTA FLOAT, VENTAGLOBALCERRADA FLOAT, TOTALGLOBALCONCILIADO FLOAT, TOTALGLOBALNOCONCILIADO FLOAT,TOTALES FLOAT, DIFERENCIATOTALESFLOAT FLOAT)");
                sql.AppendLine("");
                // Collects the sales side first, so the visor rows can be matched against it by
                // UUID.
                sql.AppendLine("SET @SQL = 'INSERT INTO #TMPUUID'+ CHAR(13)");
                // SUM(Imp_Venta_MXP_Tra) adds the MXN sales amounts of the rows that share a
                // UUIDSAT within one REPORTE.
                sql.AppendLine("SET @SQL = @SQL +'SELECT DISTINCT UUIDSAT,REPORTE,MIN(FECHA_FACTURA),SUM(Imp_Venta_MXP_Tra)'+ CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL +'FROM '+@BOOKREPORTE + CHAR(13)");
                // INGRESO rows with a positive NUM_DOC and a stamp date within the range, cut to
                // whole days; there is no REPORTE filter, so a UUID found in two reports yields
                // two rows.
                sql.AppendLine("SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND Tipo_Comprobante =''INGRESO'' AND  DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHA_INIT,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHA_END,121)+'''), 0)'");
                sql.AppendLine("SET @SQL= @SQL + 'GROUP BY UUIDSAT,REPORTE'");
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                // Unlike the other visor script, the column list is spelled out, leaving
                // ESTATUS_VENTA NULL until the updates below.
                sql.AppendLine("INSERT INTO #TMP(MODULOSATELITE, ID, ORIGEN, TIPO, RS, RFC, UUID, MES, ANIO, FECHAFACTURACION,FECHATIMBRADO,SERIE, MESFACTSORT, CANCELADO, ESTATUSCFDI, TIPOCAMBIO, IVA, SUBTOTAL, TOTAL, DESCUENTO, RET_ISR, RET_IVA, RET_IEPS, TRAS_IVA, TRAS_IEPS)");
                sql.AppendLine("EXEC usp_RPT_RPT_VISOR_SAT_COMMON_2 @TIPO, @ORIGEN, @FHA_INIT,@FHA_END, @MODULO,''");
                sql.AppendLine("");

                // Columns added after the insert start NULL for every row until the updates set
                // them.
                sql.AppendLine("ALTER TABLE #TMP ADD VENTA_GLOBAL BIT");
                sql.AppendLine("ALTER TABLE #TMP ADD ESTATUS_VENTA_GLOBAL NVARCHAR(50)");
                sql.AppendLine("ALTER TABLE #TMP ADD TOTAL_VENTA_GLOBAL FLOAT");
                sql.AppendLine("ALTER TABLE #TMP ADD DIFERENCIA_VENTA_GLOBAL FLOAT");
                sql.AppendLine("ALTER TABLE #TMP ADD CONCILIADO BIT");
                sql.AppendLine("");

                // TOTAL_VENTA_GLOBAL receives the summed sales for the same UUID; COLLATE
                // DATABASE_DEFAULT makes both sides compare under the current database's default
                // collation.
                sql.AppendLine("UPDATE T1 SET TOTAL_VENTA_GLOBAL= T2.TOTAL FROM  #TMP T1");
                sql.AppendLine("INNER JOIN #TMPUUID T2 ON T1.UUID COLLATE DATABASE_DEFAULT = T2.UUID COLLATE DATABASE_DEFAULT ");
                sql.AppendLine("");

                // VENTA_GLOBAL is 1 for rows whose SERIE equals the listed value and 0 otherwise;
                // the difference starts at 0 for every row.
                sql.AppendLine("UPDATE #TMP SET VENTA_GLOBAL=CASE WHEN SERIE='CMVG' THEN 1 ELSE 0 END, DIFERENCIA_VENTA_GLOBAL=0");
                sql.AppendLine("");

                // For global rows the gap is SUBTOTAL minus the sales total, NULL read as 0: 1000
                // against 995 gives 5 and 'CERRADO', 1000 against 1020 gives -20 and 'ABIERTO',
                // 1000 with no sales gives 1000 and 'ABIERTO'. The stored difference uses no
                // ISNULL, so it is NULL when no sales matched.
                sql.AppendLine("UPDATE #TMP SET ESTATUS_VENTA_GLOBAL= CASE WHEN ((SUBTOTAL - ISNULL(TOTAL_VENTA_GLOBAL,0)) >=0 AND (SUBTOTAL - ISNULL(TOTAL_VENTA_GLOBAL,0))<=10) THEN 'CERRADO' ELSE 'ABIERTO' END, DIFERENCIA_VENTA_GLOBAL=(SUBTOTAL - TOTAL_VENTA_GLOBAL) WHERE VENTA_GLOBAL=1");
                sql.AppendLine("");

                // The status updates run in sequence and later ones overwrite earlier ones, so a
                // UUID found under REPORTE 1 and 3 ends as 'VENTA NO CONCILIADO'.
                sql.AppendLine("UPDATE T1 SET T1.ESTATUS_VENTA = CASE WHEN T1.VENTA_GLOBAL = 0 THEN 'VENTA CONCILIADO' ELSE 'VENTA GLOBAL CONCILIADO'END, T1.CONCILIADO=1");
                sql.AppendLine("FROM  #TMP T1");
                sql.AppendLine("INNER JOIN #TMPUUID T2 ON T1.UUID COLLATE DATABASE_DEFAULT = T2.UUID COLLATE DATABASE_DEFAULT ");
                sql.AppendLine("WHERE T2.REPORTE =1");
                sql.AppendLine("");

                // Rows matched under REPORTE 3 get CONCILIADO 0.
                sql.AppendLine("UPDATE T1 SET T1.ESTATUS_VENTA = 'VENTA NO CONCILIADO', T1.CONCILIADO=0");
                sql.AppendLine("FROM  #TMP T1");
                sql.AppendLine("INNER JOIN #TMPUUID T2 ON T1.UUID COLLATE DATABASE_DEFAULT = T2.UUID COLLATE DATABASE_DEFAULT ");
                sql.AppendLine("WHERE T2.REPORTE = 3");
                sql.AppendLine("");

                // Rows matched under REPORTE 4 get CONCILIADO 0, overwriting the two updates
                // above.
                sql.AppendLine("UPDATE T1 SET T1.ESTATUS_VENTA = 'VENTA GLOBAL NO CONCILIADO', T1.CONCILIADO=0");
                sql.AppendLine("FROM  #TMP T1");
                sql.AppendLine("INNER JOIN #TMPUUID T2 ON T1.UUID COLLATE DATABASE_DEFAULT = T2.UUID COLLATE DATABASE_DEFAULT ");
                sql.AppendLine("WHERE T2.REPORTE = 4");
                sql.AppendLine("");

                // Rows still without a status are those whose UUID is missing from #TMPUUID or
                // matched only under another REPORTE value.
                sql.AppendLine("UPDATE T1 SET T1.ESTATUS_VENTA = 'VENTA NO ENCONTRADA', T1.CONCILIADO=0");
                sql.AppendLine("FROM  #TMP T1");
                sql.AppendLine("WHERE ISNULL(T1.ESTATUS_VENTA,'')='' AND VENTA_GLOBAL =0");
                sql.AppendLine("");

                // The same fallback for global rows, with its own label.
                sql.AppendLine("UPDATE T1 SET T1.ESTATUS_VENTA = 'VENTA GLOBAL NO ENCONTRADA',  T1.CONCILIADO=0");
                sql.AppendLine("FROM  #TMP T1");
                sql.AppendLine("WHERE ISNULL(T1.ESTATUS_VENTA,'')='' AND VENTA_GLOBAL =1");
                sql.AppendLine("");

                // Global rows without sales get a total of 0 and the whole SUBTOTAL as difference,
                // replacing the NULL left by the earlier update: a subtotal of 1000 gives 1000.
                sql.AppendLine("UPDATE #TMP SET TOTAL_VENTA_GLOBAL=0, DIFERENCIA_VENTA_GLOBAL = SUBTOTAL WHERE ISNULL(TOTAL_VENTA_GLOBAL,0)=0 AND VENTA_GLOBAL=1");
                sql.AppendLine("");

                // The numeric prefix makes PERIODO sort in calendar order as text, so '(02)
                // Febrero' comes before '(10) Octubre'. The CASE has no ELSE, so a month name that
                // does not match these spellings becomes NULL.
                sql.AppendLine("UPDATE #TMP SET MES =");
                sql.AppendLine("CASE WHEN MES= 'Enero' THEN '(01) Enero' ");
                sql.AppendLine("	 WHEN MES= 'Febrero' THEN '(02) Febrero' ");
                sql.AppendLine("	 WHEN MES= 'Marzo' THEN '(03) Marzo' ");
                sql.AppendLine("	 WHEN MES= 'Abril' THEN '(04) Abril'");
                sql.AppendLine("	 WHEN MES= 'Mayo' THEN '(05) Mayo'");
                sql.AppendLine("	 WHEN MES= 'Junio' THEN '(06) Junio'");
                sql.AppendLine("	 WHEN MES= 'Julio' THEN '(07) Julio' ");
                sql.AppendLine("	 WHEN MES= 'Agosto' THEN '(08) Agosto'");
                sql.AppendLine("	 WHEN MES= 'Septiembre' THEN '(09) Septiembre' ");
                sql.AppendLine("	 WHEN MES= 'Octubre' THEN '(10) Octubre'");
                sql.AppendLine("	 WHEN MES= 'Noviembre' THEN '(11) Noviembre' ");
                sql.AppendLine("	 WHEN MES= 'Diciembre' THEN '(12) Diciembre' END ");
                sql.AppendLine("");
                // Groups the non-cancelled rows per year and period into #RESUMEN by position; the
                // [SUBTOTAL PORTAL SAT] alias has no effect on where the value goes.
                sql.AppendLine("INSERT INTO #RESUMEN");
                sql.AppendLine("SELECT ANIO,MES, SUM(SUBTOTAL) AS [SUBTOTAL PORTAL SAT], SUM (DIFERENCIA_VENTA_GLOBAL),");
                // Non-global rows are split by CONCILIADO into the reconciled and unreconciled
                // columns; ISNULL turns an empty bucket into 0.
                sql.AppendLine("ISNULL(SUM( CASE WHEN CONCILIADO=1 AND VENTA_GLOBAL= 0 THEN SUBTOTAL END ),0),");
                sql.AppendLine("ISNULL(SUM( CASE WHEN CONCILIADO=0 AND VENTA_GLOBAL= 0 THEN SUBTOTAL END ),0),");
                // Global rows are split again by ESTATUS_VENTA_GLOBAL into open and closed
                // amounts.
                sql.AppendLine("ISNULL(SUM(CASE WHEN VENTA_GLOBAL= 1 AND ISNULL(ESTATUS_VENTA_GLOBAL,'') = 'ABIERTO' THEN SUBTOTAL END),0),");
                sql.AppendLine("ISNULL(SUM(CASE WHEN VENTA_GLOBAL= 1 AND ISNULL(ESTATUS_VENTA_GLOBAL,'') = 'CERRADO' THEN SUBTOTAL END),0),");
                // Global rows are also split by CONCILIADO; these two columns, not the open/closed
                // ones, feed TOTALES.
                sql.AppendLine("ISNULL(SUM(CASE WHEN VENTA_GLOBAL= 1 AND CONCILIADO=1 THEN SUBTOTAL END),0),");
                sql.AppendLine("ISNULL(SUM(CASE WHEN VENTA_GLOBAL= 1 AND CONCILIADO=0 THEN SUBTOTAL END),0),");
                // TOTALES and the difference start at 0 and are computed by the two updates after
                // the insert; a NULL CANCELADO counts as not cancelled.
                sql.AppendLine("0 AS TOTALES, 0 FROM #TMP WHERE isnull(CANCELADO,0) = 0");
                sql.AppendLine("GROUP BY ANIO,MES");
                sql.AppendLine("");

                // TOTALES adds the four reconciled and unreconciled buckets: 3000 + 1500 + 400 +
                // 100 gives 5000.
                sql.AppendLine("UPDATE #RESUMEN SET TOTALES =ISNULL(CONCILIADOVISOR,0)+ISNULL(NOCONCILIADOVISOR,0)+ISNULL(TOTALGLOBALCONCILIADO,0)+ISNULL(TOTALGLOBALNOCONCILIADO,0)");
                // The difference is SUBTOTALSAT minus TOTALES, 5000 - 5000 = 0 in the example
                // above.
                sql.AppendLine("UPDATE #RESUMEN SET DIFERENCIATOTALESFLOAT  = ISNULL(SUBTOTALSAT-TOTALES,0)");
                sql.AppendLine("");

                // The decimal(12,6) copy keeps six decimals and holds magnitudes up to
                // 999999.999999.
                sql.AppendLine("SELECT *, CONVERT(decimal(12,6),DIFERENCIATOTALESFLOAT) AS DIFERENCIATOTALES FROM #RESUMEN ORDER BY EJERCICIO,PERIODO ");
                sql.AppendLine("");

                // The drops run only when the statements above complete.
                sql.AppendLine("DROP TABLE #TMP");
                sql.AppendLine("DROP TABLE #TMPUUID");
                sql.AppendLine("DROP TABLE #RESUMEN");
                return sql.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.GetStringResumenVentasMes: " + ex.Message);
            }
        }

        /// <summary>
        /// Loads the resumen ventas mes.
        /// </summary>
        /// <param name="TypeCFDI">The type CFDI.</param>
        /// <param name="Origin">The origin.</param>
        /// <param name="FHAINI">The fhaini.</param>
        /// <param name="FHAFIN">The FHAFIN.</param>
        /// <param name="Modulo">The modulo.</param>
        /// <param name="Procedure">The procedure.</param>
        /// <returns>DataTable</returns>
        /// <exception cref="Exception"></exception>
        public DataTable LoadResumenVentasMes(CLS_Enums_Info.TypeCFDI TypeCFDI, CLS_Enums_Info.Origin Origin, string FHAINI, string FHAFIN, CLS_Enums_Info.Modulo Modulo, string Procedure)
        {
            try
            {
                // Same five parameters and conversions as GetVisorAuditaNET.
                Hashtable ht = new Hashtable();
                ht.Add("@TIPO", TypeCFDI.ToString());
                ht.Add("@ORIGEN", Origin.ToString());
                ht.Add("@FHA_INIT", FHAINI);
                ht.Add("@FHA_END", FHAFIN);
                ht.Add("@MODULO", Convert.ToInt32(Modulo));
                return SqlHelper.GetTableFromStoredProcedure(Procedure, ht, ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.LoadResumenVentasMes: " + ex.Message);
            }
        }

        /// <summary>
        /// Gets the string facturas x ventas.
        /// </summary>
        /// <returns>Query</returns>
        /// <exception cref="Exception"></exception>
        public string GetStringFacturasXVentas()
        {
            try
            {
                StringBuilder sql = new StringBuilder();

                sql.AppendLine("DECLARE @BOOKREPORTE NVARCHAR(50)");
                sql.AppendLine("DECLARE @SQL NVARCHAR(MAX)");
                sql.AppendLine("");
                // Same upper-case book lookup as GetStringResumenVentasMes.
                sql.AppendLine("SET @BOOKREPORTE = (SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ =( SELECT TOP 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ='REPORTEVENTASDIARIAS' AND ESTATUS='A' ));");
                sql.AppendLine("");
                // This #TMP has no FECHATIMBRADO or SERIE column, matching the column list of the
                // procedure insert below.
                sql.AppendLine("CREATE TABLE #TMP(MODULOSATELITE NVARCHAR(50), ID numeric (9, 0), ORIGEN NVARCHAR(50),TIPO NVARCHAR(50), RS NVARCHAR(MAX), RFC NVARCHAR(50),");
                sql.AppendLine("UUID NVARCHAR(50), MES NVARCHAR(50), ANIO INT,	FECHAFACTURACION DATETIME,	MESFACTSORT NVARCHAR(50), CANCELADO BIT, ESTATUSCFDI NVARCHAR(50), TIPOCAMBIO FLOAT, IVA FLOAT, SUBTOTAL FLOAT,");
                sql.AppendLine("TOTAL FLOAT, DESCUENTO FLOAT, RET_ISR FLOAT, RET_IVA FLOAT, RET_IEPS FLOAT, TRAS_IVA FLOAT, TRAS_IEPS FLOAT, ESTATUS_VENTA NVARCHAR(100))");
                // Holds distinct UUID and REPORTE pairs only, with no amounts.
                sql.AppendLine("CREATE TABLE #TMPUUID (UUID NVARCHAR(50), REPORTE INT)");
                sql.AppendLine("");

                sql.AppendLine("");

                // Collects INGRESO UUIDs of the book whose stamp date falls in the range, cut to
                // whole days, with a positive NUM_DOC.
                sql.AppendLine("SET @SQL = 'INSERT INTO #TMPUUID'+ CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL +'SELECT DISTINCT UUIDSAT,Reporte'+ CHAR(13)");
                sql.AppendLine("SET @SQL = @SQL +'FROM '+@BOOKREPORTE + CHAR(13)");
                sql.AppendLine("SET @SQL= @SQL + 'WHERE NUM_DOC>0 AND Tipo_Comprobante =''INGRESO'' AND  DATEADD(DD, DATEDIFF(DD, 0, FECHA_TIMBRADO), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHA_INIT,121)+'''), 0) AND DATEADD(DD, DATEDIFF(DD, 0, '''+CONVERT(VARCHAR,@FHA_END,121)+'''), 0)'");
                sql.AppendLine("EXECUTE SP_EXECUTESQL @SQL");
                sql.AppendLine("");

                // Rows come from usp_RPT_RPT_VISOR_SAT_MASK, which takes five arguments, not the
                // COMMON_2 procedure used by the other visor scripts.
                sql.AppendLine("INSERT INTO #TMP(MODULOSATELITE, ID, ORIGEN, TIPO, RS, RFC, UUID, MES, ANIO, FECHAFACTURACION, MESFACTSORT, CANCELADO, ESTATUSCFDI, TIPOCAMBIO, IVA, SUBTOTAL, TOTAL, DESCUENTO, RET_ISR, RET_IVA, RET_IEPS, TRAS_IVA, TRAS_IEPS)");
                sql.AppendLine("EXEC usp_RPT_RPT_VISOR_SAT_MASK @TIPO, @ORIGEN, @FHA_INIT,@FHA_END, @MODULO");
                sql.AppendLine("");

                // As in GetStringResumenVentasMes, later updates overwrite earlier ones: REPORTE 4
                // wins over 3, and 3 over 1.
                sql.AppendLine("UPDATE T1 SET T1.ESTATUS_VENTA = 'VENTA CONCILIADO'");
                sql.AppendLine("FROM  #TMP T1");
                sql.AppendLine("INNER JOIN #TMPUUID T2 ON T1.UUID COLLATE DATABASE_DEFAULT = T2.UUID COLLATE DATABASE_DEFAULT ");
                sql.AppendLine("WHERE T2.REPORTE =1");
                sql.AppendLine("");

                sql.AppendLine("UPDATE T1 SET T1.ESTATUS_VENTA = 'VENTA NO CONCILIADO'");
                sql.AppendLine("FROM  #TMP T1");
                sql.AppendLine("INNER JOIN #TMPUUID T2 ON T1.UUID COLLATE DATABASE_DEFAULT = T2.UUID COLLATE DATABASE_DEFAULT ");
                sql.AppendLine("WHERE T2.REPORTE = 3");
                sql.AppendLine("");

                sql.AppendLine("UPDATE T1 SET T1.ESTATUS_VENTA = 'VENTA GLOBAL NO CONCILIADO'");
                sql.AppendLine("FROM  #TMP T1");
                sql.AppendLine("INNER JOIN #TMPUUID T2 ON T1.UUID COLLATE DATABASE_DEFAULT = T2.UUID COLLATE DATABASE_DEFAULT ");
                sql.AppendLine("WHERE T2.REPORTE = 4");
                sql.AppendLine("");

                // Rows with no status yet, whether unmatched or matched under another REPORTE
                // value, are labelled not found.
                sql.AppendLine("UPDATE T1 SET T1.ESTATUS_VENTA = 'VENTA NO ENCONTRADA'");
                sql.AppendLine("FROM  #TMP T1");
                sql.AppendLine("WHERE ISNULL(T1.ESTATUS_VENTA,'')=''");
                sql.AppendLine("");

                // MES is ordered as the text the procedure returns; there is no numeric prefix
                // step here as in GetStringResumenVentasMes.
                sql.AppendLine("SELECT * FROM #TMP");
                sql.AppendLine("ORDER BY ANIO,MES");
                sql.AppendLine("");

                sql.AppendLine("DROP TABLE #TMP");
                sql.AppendLine("DROP TABLE #TMPUUID");

                return sql.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_ReporteVentasDiarias_DAL.GetStringFacturasXVentas: " + ex.Message);
            }
        }
        #endregion

    }
}
