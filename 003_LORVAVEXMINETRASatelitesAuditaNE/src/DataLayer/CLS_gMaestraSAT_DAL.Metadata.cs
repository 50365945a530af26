/*
 * Reads and writes document metadata in a header table that CLS_MAESTRA resolves from a book name,
 * and reads SAT status data from gMaestraSAT, through SqlHelper and the instance ConnectionString.
 * The insert and update methods build a typed field list and hand it to Functions only when the
 * header table name resolves. Several methods store the resolved name in the shared
 * HeaderTableName field before building SQL from it. The report methods return cancelled or
 * rejected documents, and GetCanceladosOracle copies audit rows into an Oracle table inside one
 * transaction, then marks each copied row as exported. Most errors are rethrown as a new Exception
 * that carries only the message, sometimes prefixed with the method name.
 */
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.Facturak.Data;
using LORVAVEX.MINETRA.Satelites.Facturak.Entity;
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        /// <summary>
        /// Actualiza la metadata del documento que se consulta al SAT
        /// </summary>
        /// <param name="gMaestraInfo"></param>
        /// <returns></returns>
        public int UpdataMetadata(CLS_gMaestraInfo gMaestraInfo)
        {
            try
            {
                // A null argument skips all work and the method returns 0, the same result as an
                // unresolved table.
                if (gMaestraInfo != null)
                {
                    // Each entry pairs a column name with its value as text and a FieldType that
                    // tells the book layer how to treat that text.
                    List<CLS_FieldValues> lstFieldValues = new List<CLS_FieldValues>();

                    lstFieldValues.Add(new CLS_FieldValues(FieldName.uuid, gMaestraInfo.uuid,
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.RFCEmisor, gMaestraInfo.RFCEmisor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.RazonSocialEmisor, gMaestraInfo.RazonSocialEmisor,
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.RFCReceptor, gMaestraInfo.RFCReceptor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.RazonSocialReceptor, gMaestraInfo.RazonSocialReceptor,
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    // Numbers and dates are turned into text with ToString, so they take the
                    // current culture's format before the book layer reads them.
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.Año, gMaestraInfo.Año.ToString(),
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number));
                    // Mes is already a string and goes through unchanged, typed as String and not
                    // Number.
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.Mes, gMaestraInfo.Mes,
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.FechaTimbrado, gMaestraInfo.FechaTimbrado.ToString(),
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.Total, gMaestraInfo.Total.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.AgrupacionId, gMaestraInfo.AgrupacionId.ToString(),
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.FechaFacturacion, gMaestraInfo.FechaFacturacion.ToString(),
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.TipoComprobante, gMaestraInfo.TipoComprobante.ToString(),
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.Origen, gMaestraInfo.Origen.ToString(),
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    // The boolean is stored as a number: true becomes "1" and false becomes "0".
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.Cancelado, (gMaestraInfo.Cancelado ? 1 : 0).ToString(),
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number));

                    // The header table name is looked up again on every call and written to the
                    // shared HeaderTableName field, so the field always holds the most recent
                    // lookup.
                    CLS_MAESTRA RenretecBook = new CLS_MAESTRA();
                    RenretecBook.ConnectionString = this.ConnectionString;
                    HeaderTableName = RenretecBook.GetHeaderTableName(BookName);
                    // A null, empty or whitespace table name means nothing is written and the
                    // method falls through to return 0.
                    if (!string.IsNullOrWhiteSpace(HeaderTableName))
                    {
                        // The row to change is chosen by gMaestraInfo.ID, and the method returns
                        // whatever UpdateinBook reports.
                        return Functions.UpdateinBook(BookName, lstFieldValues, null, gMaestraInfo.ID, ConnectionString);
                    }

                }

                return 0;
            }
            catch (Exception ex)
            {
                // The original exception is not attached; only its message is kept, behind the
                // "UpdateMetadata: " prefix.
                throw new Exception(string.Format("UpdateMetadata: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Inserta la metadata del documento que se consulta al SAT
        /// </summary>
        /// <param name="gMaestraInfo"></param>
        /// <returns></returns>
        public int InsertMetadata(CLS_gMaestraInfo gMaestraInfo)
        {
            try
            {
                // Same null rule as UpdataMetadata: a null argument returns 0 without touching the
                // database.
                if (gMaestraInfo != null)
                {
                    // Builds the same fields, types and order as UpdataMetadata, so a column added
                    // to one list must also be added to the other to keep inserts and updates
                    // matched.
                    List<CLS_FieldValues> lstFieldValues = new List<CLS_FieldValues>();

                    lstFieldValues.Add(new CLS_FieldValues(FieldName.uuid, gMaestraInfo.uuid,
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.RFCEmisor, gMaestraInfo.RFCEmisor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.RazonSocialEmisor, gMaestraInfo.RazonSocialEmisor,
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.RFCReceptor, gMaestraInfo.RFCReceptor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.RazonSocialReceptor, gMaestraInfo.RazonSocialReceptor,
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.Año, gMaestraInfo.Año.ToString(),
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.Mes, gMaestraInfo.Mes,
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.FechaTimbrado, gMaestraInfo.FechaTimbrado.ToString(),
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.Total, gMaestraInfo.Total.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.AgrupacionId, gMaestraInfo.AgrupacionId.ToString(),
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.FechaFacturacion, gMaestraInfo.FechaFacturacion.ToString(),
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.TipoComprobante, gMaestraInfo.TipoComprobante.ToString(),
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.Origen, gMaestraInfo.Origen.ToString(),
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFieldValues.Add(new CLS_FieldValues(FieldName.Cancelado, (gMaestraInfo.Cancelado ? 1 : 0).ToString(),
                        CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number));

                    CLS_MAESTRA RenretecBook = new CLS_MAESTRA();
                    RenretecBook.ConnectionString = this.ConnectionString;
                    // The table lookup only decides whether to insert; the insert itself goes
                    // through BookName.
                    HeaderTableName = RenretecBook.GetHeaderTableName(BookName);
                    if (!string.IsNullOrWhiteSpace(HeaderTableName))
                    {
                        // No ID is passed, so the book layer places the new row, and its return
                        // value is handed straight back.
                        return Functions.InsertinBook(BookName, lstFieldValues, null, ConnectionString);
                    }

                }

                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("InsertMetadata: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene el ID del documento dependiendo del UUID.
        /// </summary>
        /// <param name="UUID"></param>
        /// <returns></returns>
        public int GetIDByUUID(string UUID)
        {
            try
            {
                CLS_MAESTRA RenretecBook = new CLS_MAESTRA();
                RenretecBook.ConnectionString = this.ConnectionString;
                // This check uses IsNullOrEmpty, so a whitespace-only name would still be used
                // here, unlike the metadata methods.
                string TableName = RenretecBook.GetHeaderTableName(BookName.ToString());
                if (!string.IsNullOrEmpty(TableName))
                {
                    // Single quotes in the UUID are doubled, so ab'c is written as 'ab''c'; a null
                    // UUID becomes an empty string. Rows with NUM_DOC of zero or below are never
                    // matched.
                    string _query = string.Format("SELECT {0} FROM {1} WHERE ({2} = '{3}') AND (NUM_DOC > 0)",
                        "Num_doc", TableName, "UUIDSAT", (UUID ?? string.Empty).Replace("'", "''"));

                    // A null result or a result with no rows both end in the return of 0 below.
                    DataTable data = SqlHelper.ExecuteDatatable(_query, this.ConnectionString);

                    if (data != null)
                    {
                        if (data.Rows.Count > 0)
                        {
                            // With several matching rows only the first is used; a value that is
                            // not an integer makes int.Parse throw, and the catch wraps that.
                            return int.Parse(data.Rows[0]["Num_Doc"].ToString());
                        }
                    }
                }

                return 0;
            }
            catch (Exception ex)
            {
                // The prefix "GetEntityObjectsByUUID" differs from the method name, so search for
                // that text when tracing this error.
                throw new Exception(string.Format("GetEntityObjectsByUUID: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Stamps the SAT status-change date once and sets the SAT cancellation date on the header
        /// row whose num_doc equals gMaestraInfo.ID; it does nothing if the table name does not
        /// resolve.
        /// </summary>
        public void ActualizarFechaEstatusSAT(CLS_gMaestraInfo gMaestraInfo)
        {
            try
            {
                CLS_MAESTRA RenretecBook = new CLS_MAESTRA();
                RenretecBook.ConnectionString = this.ConnectionString;
                HeaderTableName = RenretecBook.GetHeaderTableName(BookName);
                if (!string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    // The CASE keeps FechaCambioEstatusSAT once it has a value, so only the first
                    // call sets it to the server's getDate(). FechaCancelacionSAT is overwritten
                    // on every call.
                    string _query = string.Format("update {0} set " +
                                                    "{1} = case when {1} is null then {2} else {1} end, " +
                                                    "{3} = {4} " +
                                                    "where num_doc = {5}",
                                                    HeaderTableName,
                                                    "FechaCambioEstatusSAT", "getDate()",
                                                    "FechaCancelacionSAT", (gMaestraInfo.FechaCancelacion.Year == 1) ? "null" : string.Format("'{0}'", gMaestraInfo.FechaCancelacion.ToString("yyyy-MM-dd H:mm:ss")),
                                                    gMaestraInfo.ID);

                    // The number of affected rows is not checked, so an ID that matches no row
                    // passes silently.
                    SqlHelper.ExecuteNonQuery(_query, this.ConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ActualizarFechaEstatus: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns the header rows whose NUM_DOC equals Id, or null when the table name does not
        /// resolve; an Id of zero or below always gives an empty table because of the NUM_DOC &gt;
        /// 0 filter.
        /// </summary>
        public DataTable GetEntityObject(int Id)
        {
            DataTable data;
            try
            {
                CLS_MAESTRA RenretecBook = new CLS_MAESTRA();
                RenretecBook.ConnectionString = this.ConnectionString;
                HeaderTableName = RenretecBook.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    string _SQLComprobante = string.Format("SELECT * FROM {0} WHERE (NUM_DOC > 0) AND (NUM_DOC = {1}) ", HeaderTableName, Id);

                    data = SqlHelper.ExecuteDatatable(_SQLComprobante, this.ConnectionString);
                    return data;
                }
            }
            catch (Exception Ex)
            {
                // Rethrown with the message only and no prefix.
                throw new Exception(Ex.Message);
            }

            return null;
        }

        /// <summary>
        /// Returns an empty DataTable that has only the columns of the chosen table: tipo "1" uses
        /// the header table of Book, "2" its detail table, and "3" or any other value uses Book
        /// itself as the table name.
        /// </summary>
        public DataTable GetTableSchema(string Book, string tipo)
        {
            try
            {
                CLS_MAESTRA RenretecBook = new CLS_MAESTRA();
                RenretecBook.ConnectionString = this.ConnectionString;
                string TableName = "";
                switch (tipo)
                {
                    case "1":
                        TableName = RenretecBook.GetHeaderTableName(Book);
                        break;

                    case "2":
                        TableName = RenretecBook.GetDetailTableName(Book);
                        break;

                    case "3":
                        TableName = Book;
                        break;
                    default:
                        TableName = Book;
                        break;
                }

                if (!string.IsNullOrEmpty(TableName))
                {
                    // WHERE 1=0 matches no row, so only the schema comes back.
                    string _query = string.Format("SELECT * FROM {0} WHERE 1=0 ", TableName);

                    DataTable data = SqlHelper.ExecuteDatatable(_query, this.ConnectionString);
                    return data;
                }
            }
            catch (Exception)
            {
            }
            return null;
        }
        /// <summary>
        /// Returns the UUIDs in gMaestraSAT whose billing date starts with the given text. Style
        /// 126 renders dates as yyyy-mm-ddThh:mi:ss.mmm, so a yyyy-MM prefix selects a whole month
        /// and yyyy-MM-dd a single day.
        /// </summary>
        public List<String> getuuids(String fecha)
        {
            // A null fecha becomes an empty prefix, so LIKE '%' matches every row whose date is
            // not null.
            String SQL = "SELECT UPPER(UUIDSAT) as UUIDSAT FROM gMaestraSat WHERE CONVERT(VARCHAR(40), fechafacturacionsat, 126) like '" + (fecha ?? string.Empty).Replace("'", "''") + "%'";
            DataTable dt = SqlHelper.ExecuteDatatable(SQL, ConnectionString);
            // Values are upper-cased in SQL; a row with a null UUIDSAT becomes a null entry in the
            // list.
            return dt.AsEnumerable().Select(x => x.Field<String>("UUIDSAT")).ToList();
        }
        /// <summary>
        /// Lists documents from the gMaestra header table whose type is none of the four known
        /// types, marked 'RECHAZADA', with their SAT status taken from gMaestraSAT.
        /// </summary>
        public DataTable GetComprobantesRechazados(int ANIO, int MES, int FILTROFECHA, string ORIGEN)
        {
            StringBuilder SQL = new StringBuilder();
            DataTable dt;

            LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA RenretecBook = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            RenretecBook.ConnectionString = this.ConnectionString;
            // The table name is resolved for the fixed book "gMaestra", not BookName, and outside
            // the try, so errors from the lookup reach the caller unwrapped.
            string SQLTABLE = RenretecBook.GetHeaderTableName("gMaestra");
            try
            {
                SQL.AppendLine("DECLARE @QUERY NVARCHAR(MAX)");
                SQL.AppendLine("DECLARE @ANIO float");
                SQL.AppendLine("DECLARE @MES float");
                SQL.AppendLine("DECLARE @PORFECHATIMBRADO float");
                SQL.AppendLine("DECLARE @ORIGEN nvarchar(MAX)");
                SQL.AppendLine(string.Format("SET @ANIO ={0}", ANIO));
                SQL.AppendLine(string.Format("SET @MES ={0}", MES));
                SQL.AppendLine(string.Format("SET @PORFECHATIMBRADO ={0}", FILTROFECHA));
                // Each comma-separated origin is trimmed, stripped of surrounding quotes and
                // quoted again, then all quotes are doubled for the SET literal. The input
                // PROVEEDORES, CLIENTES leaves @ORIGEN holding 'PROVEEDORES','CLIENTES' for the IN
                // list.
                SQL.AppendLine(string.Format("SET @ORIGEN ='{0}'", (ORIGEN == null ? string.Empty : string.Join(",", ORIGEN.Split(',').Select(x => "'" + x.Trim().Trim('\'').Replace("'", "''") + "'"))).Replace("'", "''")));
                // UUID is NOT NULL UNIQUE, so two source rows with the same UUID make the insert
                // below fail.
                SQL.AppendLine("CREATE TABLE #RESULT(IDGMAESTRA INT, UUID NVARCHAR(50) NOT NULL UNIQUE, ORIGEN NVARCHAR(50), TIPOCOMPROBANTE NVARCHAR(50), SERIE NVARCHAR(50), FOLIO NVARCHAR(50), RFC NVARCHAR(30), RAZONSOCIAL NVARCHAR(300), FECHATIMBRADO DATETIME, FECHAFACTURACION DATETIME, SUBTOTAL FLOAT, IVA FLOAT, TOTAL FLOAT, MONEDA NVARCHAR(50), TIPOCAMBIO FLOAT, ESTATUSSAT NVARCHAR(50), ESTATUSEMPRESA NVARCHAR(50), ESTATUSINTERNO NVARCHAR(100))");
                // The SELECT sits inside an N'...' literal run by SP_EXECUTESQL, which is why its
                // quotes are doubled.
                SQL.AppendLine("SET @QUERY = N'");
                SQL.AppendLine("SELECT NUM_DOC, UUID, ORIGEN, TIPOCOMPROBANTE, SERIE, FOLIO, ");
                // For origin PROVEEDORES the issuer's RFC and name are reported, otherwise the
                // receiver's; SUBTOTAL and IVA are always 0.
                SQL.AppendLine("CASE WHEN ORIGEN = ''PROVEEDORES'' THEN RFCEMISOR ELSE RFCRECEPTOR END, CASE WHEN ORIGEN = ''PROVEEDORES'' THEN RAZONSOCIALEMISOR ELSE RAZONSOCIALRECEPTOR END, FECHATIMBRADO, FECHAFACTURACION, 0,0,TOTAL,");
                // The cancelled flag fills ESTATUSEMPRESA and the constant RECHAZADA fills
                // ESTATUSINTERNO, in the column order of the INSERT below.
                SQL.AppendLine("MONEDA, TIPOCAMBIO, CASE WHEN CANCELADO = 0 THEN ''VIGENTE'' ELSE ''CANCELADO'' END,''RECHAZADA''");
                SQL.AppendLine(string.Format("FROM {0} '",SQLTABLE));
                SQL.AppendLine("+ ");
                // A FILTROFECHA of 1 filters on the stamping date's month and year; any other
                // value filters on the billing date.
                SQL.AppendLine("CASE WHEN @PORFECHATIMBRADO = 1 THEN ' WHERE MONTH(FECHATIMBRADO) = ' + CONVERT(NVARCHAR, @MES) + ' AND YEAR(FECHATIMBRADO) = ' + CONVERT(NVARCHAR, @ANIO) + ' AND NUM_DOC > 0 AND ORIGEN IN ('+@ORIGEN+')'  ");
                SQL.AppendLine("ELSE ' WHERE MONTH(FECHAFACTURACION) = ' + CONVERT(NVARCHAR, @MES) + ' AND YEAR(FECHAFACTURACION) = ' + CONVERT(NVARCHAR, @ANIO) + ' AND NUM_DOC > 0 AND ORIGEN IN ('+@ORIGEN+')' END");
                // Only 36-character UUIDs are kept, and a null type counts as not one of the four,
                // so rows with no type are returned too.
                SQL.AppendLine("+ ' AND LEN(UUID)=36  AND (ISNULL(TIPOCOMPROBANTE,'''')<>''INGRESO'' and ISNULL(TIPOCOMPROBANTE,'''')<>''EGRESO'' and ISNULL(TIPOCOMPROBANTE,'''')<>''PAGO'' and ISNULL(TIPOCOMPROBANTE,'''')<>''TRASLADO'')'");
                SQL.AppendLine("");
                // Seventeen columns are listed and the dynamic SELECT yields seventeen in the same
                // order; ESTATUSSAT is left out and set by the UPDATE below.
                SQL.AppendLine("INSERT INTO #RESULT(IDGMAESTRA, UUID, ORIGEN, TIPOCOMPROBANTE, SERIE, FOLIO, RFC, RAZONSOCIAL, FECHATIMBRADO, FECHAFACTURACION, SUBTOTAL, IVA, TOTAL, MONEDA, TIPOCAMBIO, ESTATUSEMPRESA, ESTATUSINTERNO)");
                SQL.AppendLine("EXEC SP_EXECUTESQL @QUERY");
                SQL.AppendLine("");
                SQL.AppendLine("UPDATE #RESULT");
                // Rows with no matching UUID in gMaestraSAT keep a null ESTATUSSAT.
                SQL.AppendLine("SET #RESULT.ESTATUSSAT = CASE WHEN ISNULL(MAESTRA.CanceladoSAT,0) = 0 THEN 'VIGENTE' ELSE 'CANCELADO' END ");
                // COLLATE forces one collation on the comparison between the temporary table and
                // gMaestraSAT.
                SQL.AppendLine("FROM gMaestraSAT  MAESTRA WHERE #RESULT.UUID = MAESTRA.UUIDSAT COLLATE MODERN_SPANISH_CI_AS");
                SQL.AppendLine("");
                SQL.AppendLine("SELECT * FROM #RESULT");
                SQL.AppendLine("");
                // The temporary table is dropped after the SELECT, so the same batch can run again
                // on the same connection.
                SQL.AppendLine("DROP TABLE #RESULT");
                SQL.AppendLine("");
                dt = SqlHelper.ExecuteDatatable(SQL.ToString(), this.ConnectionString);
                return dt;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Returns SAT documents with stamping or billing dates in a day range, plus the columns
        /// GetCanceladosOracle needs: FechaNum, an empty Exportado, RFCEmpresa and IdConf.
        /// </summary>
        public DataTable GetFacturasCanceladasFenreVik(string FHAINI, string FHAFIN, bool Verificar, string TipoComprobante, string RFCEmpresa,string ConexionExporacion,int IdConf)
        {
            StringBuilder SQL = new StringBuilder();
            DataTable dt;
            string Fecha = string.Empty;
            string Condicion = string.Empty;

            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_GeneralConfig_Info GInfo;
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_GeneralConfig_BAL BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_GeneralConfig_BAL();
            BAL.ConnectionString = ConexionExporacion;
            // The configuration is read through ConexionExporacion, and outside the try, so its
            // errors are not wrapped.
            GInfo = BAL.GetGeneralConfigInfo();

            try
            {
                string FechaInicio = (FHAINI ?? string.Empty).Replace("'", "''");
                string FechaFin = (FHAFIN ?? string.Empty).Replace("'", "''");
                string Tipo = (TipoComprobante ?? string.Empty).Replace("'", "''");

                // Only the exact text "Fecha de Timbrado" selects the stamping date; any other
                // value, including null, selects the billing date.
                if (GInfo.TipoFecha=="Fecha de Timbrado")
                    Condicion = "FechaTimbradoSAT";
                else
                    Condicion = "FechaFacturacionSAT";

                // DATEADD(dd, DATEDIFF(dd, 0, x), 0) cuts a value to midnight, so both ends of the
                // range count as whole days. With Verificar true there is no cancelled or
                // UUID-length filter.
                if (Verificar)
                    Fecha = string.Format("  WHERE DATEADD(dd, DATEDIFF(dd, 0, {0}), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '{1}'), 0) and DATEADD(dd, DATEDIFF(dd, 0, '{2}'), 0) and OrigenSAT='{3}'", Condicion, FechaInicio, FechaFin, Tipo);
                else
                    Fecha = string.Format("  WHERE CanceladoSAT =1 AND DATEADD(dd, DATEDIFF(dd, 0, {0}), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '{1}'), 0) and DATEADD(dd, DATEDIFF(dd, 0, '{2}'), 0) and LEN(UUIDSAT)=36 and OrigenSAT='{3}'", Condicion, FechaInicio, FechaFin, Tipo);

                SQL.AppendLine("SELECT UUIDSAT,TipoComprobanteSAT,OrigenSAT ,FolioSAT ,SerieSAT , RFCEmisorSAT  ,RazonSocialEmisorSAT, RFCReceptorSAT , RazonSocialReceptorSAT,ISNULL(IvaSAT,0) as IvaSAT ,ISNULL(SubtotalSAT,0) as SubtotalSAT,ISNULL(TotalSAT,0) as TotalSAT,FechaCancelacionSAT,");
                SQL.AppendLine("case ");
                SQL.AppendLine("when isnull(FechaCancelacionSAT,'')<>'' then ");
                // Builds yyyyMMdd from the cancellation date; STR(3, 2) gives " 3", and replacing
                // the space gives "03".
                SQL.AppendLine("CAST(YEAR (FechaCancelacionSAT) AS nvarchar(10)) + CAST(REPLACE(STR(MONTH (FechaCancelacionSAT), 2), SPACE(1), '0') AS nvarchar (5)) +CAST(REPLACE(STR(DAY (FechaCancelacionSAT), 2), SPACE(1), '0') AS nvarchar (5))");
                SQL.AppendLine("	else ");
                // A null cancellation date gives '00000000', so FechaNum always has eight
                // characters.
                SQL.AppendLine("		'00000000'");
                // Exportado starts empty and is set later by GetCanceladosOracle; RFCEmpresa is
                // repeated as a constant on every row.
                SQL.AppendLine(string.Format("	end AS FechaNum,'' as Exportado,'{0}' as RFCEmpresa", (RFCEmpresa ?? string.Empty).Replace("'", "''")));
                SQL.AppendLine(string.Format(",{0} as IdConf",IdConf));
                SQL.AppendLine(string.Format("FROM gMaestraSAT"));
                SQL.AppendLine(string.Format("{0}", Fecha));

                // The query runs on ConexionExporacion, not on the instance ConnectionString.
                dt = SqlHelper.ExecuteDatatable(SQL.ToString(), ConexionExporacion);
                return dt;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Runs ListaUUIDs against Oracle to get the rows already in TablaCancelaciones, adds a row
        /// for each DT_Aud UUID not yet present, inserts them in one transaction and marks those
        /// DT_Aud rows as exported.
        /// </summary>
        public DataTable GetCanceladosOracle(string m_Servidor, string m_protocolo, string m_puerto, string m_Service_Name, string m_database, string m_usuario, string m_password, string ListaUUIDs, DataTable DT_Aud,SplashScreenManager SP, string TablaCancelaciones)
        {
            StringBuilder SQL = new StringBuilder();
            DataTable DT;
            string ListUUID = string.Empty;
            List<DataRow> Exportados = new List<DataRow>();
            Oracle.ManagedDataAccess.Client.OracleConnection Conn;
            Conn = new Oracle.ManagedDataAccess.Client.OracleConnection(string.Format("Data Source=(DESCRIPTION=(ADDRESS=(PROTOCOL={0})(HOST={1})(PORT={2}))(CONNECT_DATA=(SERVICE_NAME={3})));User Id = {4}; Password = {5}; Connection Timeout=60; ", m_protocolo, m_Servidor, m_puerto, m_Service_Name, m_usuario, m_password));

            try
            {
                DataSet ds = new DataSet();
                DataSet dts = new DataSet();
                DataRow NewRow;
                Conn.Open();
                Oracle.ManagedDataAccess.Client.OracleCommand cmd = new Oracle.ManagedDataAccess.Client.OracleCommand();
                cmd.Connection = Conn;
                // ListaUUIDs is the whole command text; its result fills the DataSet table named
                // TablaCancelaciones, and that table's FACT_UUID column is what the existing UUIDs
                // are read from.
                cmd.CommandText = string.Format("{0}", ListaUUIDs);
                cmd.CommandType = CommandType.Text;
                Oracle.ManagedDataAccess.Client.OracleDataAdapter da = new Oracle.ManagedDataAccess.Client.OracleDataAdapter();
                da.SelectCommand = cmd;
                da.Fill(dts, string.Format("{0}", TablaCancelaciones));
                // The command builder derives the INSERT from the SELECT, and da.Update uses it
                // only for rows in the Added state, so the fetched rows are not inserted again.
                Oracle.ManagedDataAccess.Client.OracleCommandBuilder cb = new Oracle.ManagedDataAccess.Client.OracleCommandBuilder(da);
                da.InsertCommand = cb.GetInsertCommand();
                // DT and dts.Tables[TablaCancelaciones] are the same table, so the new rows are
                // added next to the fetched ones.
                DT = dts.Tables[0];
                Oracle.ManagedDataAccess.Client.OracleTransaction Tran = Conn.BeginTransaction(IsolationLevel.ReadCommitted);
                da.InsertCommand.Transaction = Tran;
                // When Oracle returned no rows, every DT_Aud row is exported.
                if (DT.Rows.Count == 0)
                {
                    try
                    {
                        int i = 0;
                        foreach (DataRow row in DT_Aud.Rows)
                        {
                            i++;
                            // Progress text on the splash screen, counted against the total of
                            // DT_Aud.
                            SP.SetWaitFormDescription("Exportando " +i+" de "+DT_Aud.Rows.Count);
                            Exportados.Add(row);
                            NewRow = dts.Tables[TablaCancelaciones].NewRow();
                            NewRow["FACT_UUID"] = row["UUIDSAT"].ToString();
                            // FACT_FCARGA is today's date as yyyyMMdd and FACT_HCARGA the current
                            // time as HHmmss; FACT_FCANC takes FechaNum as built by
                            // GetFacturasCanceladasFenreVik.
                            NewRow["FACT_FCARGA"] = DateTime.Today.Year.ToString() + DateTime.Today.Month.ToString().PadLeft(2, '0') + DateTime.Today.Day.ToString().PadLeft(2, '0');
                            NewRow["FACT_HCARGA"] = DateTime.Now.ToString("HHmmss");
                            NewRow["FACT_FCANC"] = row["FechaNum"].ToString();
                            dts.Tables[TablaCancelaciones].Rows.Add(NewRow);
                        }
                    }
                    catch (Exception ex)
                    {
                        Tran.Rollback();
                        Conn.Close();
                        throw new Exception(ex.Message);
                    }
                }
                else
                {
                    if (DT.Rows.Count > 0)
                    {
                        // Builds a quoted list of the existing UUIDs, such as 'A','B', for the
                        // filter below.
                        foreach (DataRow row in DT.Rows)
                        {
                            if (String.IsNullOrEmpty(ListUUID))
                            {
                                ListUUID = "'" + row["FACT_UUID"].ToString() + "'";
                            }
                            else
                            {
                                ListUUID = ListUUID + ",'" + row["FACT_UUID"].ToString() + "'";
                            }
                        }
                    }
                    // DataTable.Select keeps only the DT_Aud rows whose UUIDSAT is not in that
                    // list, so a UUID already in Oracle is skipped.
                    var AUD = DT_Aud.Select(string.Format("UUIDSAT NOT IN ({0})", ListUUID));
                    int u = 0;
                    foreach (DataRow aud in AUD)
                    {
                        u++;
                        SP.SetWaitFormDescription("Exportando " + u + " de " + DT_Aud.Rows.Count);
                        Exportados.Add(aud);
                        NewRow = dts.Tables[TablaCancelaciones].NewRow();
                        NewRow["FACT_UUID"] = aud["UUIDSAT"].ToString();
                        NewRow["FACT_FCARGA"] = DateTime.Today.Year.ToString() + DateTime.Today.Month.ToString().PadLeft(2, '0') + DateTime.Today.Day.ToString().PadLeft(2, '0');
                        NewRow["FACT_HCARGA"] = DateTime.Now.ToString("HHmmss");
                        NewRow["FACT_FCANC"] = aud["FechaNum"].ToString();
                        dts.Tables[TablaCancelaciones].Rows.Add(NewRow);
                    }
                }
                try
                {
                    // All added rows are inserted inside the transaction; any failure rolls back
                    // the whole batch.
                    da.Update(dts, TablaCancelaciones);
                    Tran.Commit();
                }
                catch (Exception e)
                {
                    Tran.Rollback();
                    Conn.Close();
                    throw new Exception(e.Message);
                }
                // Rows are marked only after the commit, so Exportado is set exactly for the rows
                // written to Oracle.
                foreach (DataRow Exportado in Exportados)
                {
                    Exportado["Exportado"] = "Exportado";
                }
                Conn.Dispose();
                // DT_Aud is returned as the same instance, changed in place.
                return DT_Aud;
            }
            catch (Exception ex)
            {
                Conn.Close();
                throw new Exception(ex.Message);
            }
            finally
            {
                // The finally closes the connection on every path, including the early closes in
                // the catch blocks.
                Conn.Close();
            }
        }
    }
}
