/*
 * Reads and writes invoice header records held in a configurable book, and runs reporting queries
 * over the gMaestraSAT table and the gMaestra book's header table. Most methods first ask
 * CLS_MAESTRA for the book's header table name. When that name is blank they skip the database
 * work and return 0 or null. Several of them store the resolved name in the shared HeaderTableName
 * property, where it stays after the call. Insert and update pass typed field/value lists to
 * Functions; the other methods build SQL text with string.Format, doubling single quotes in string
 * arguments, and run it through SqlHelper.
 */
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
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
        /// Updates the record whose key is gMaestraInfo.ID with the metadata fields below. It
        /// returns the count from Functions.UpdateinBook, or 0 when the argument is null or the
        /// book has no header table.
        /// </summary>
        public int UpdataMetadata(CLS_gMaestraInfo gMaestraInfo)
        {
            try
            {
                int Saved = 0;

                if (gMaestraInfo == null) return 0;

                // Each entry pairs a column with its value as text and a type tag. Non-string
                // values are turned to text with ToString() before the book layer gets them.
                // InsertMetadata builds the same list, so a column added here should be added
                // there too, or inserts and updates will write different columns.
                List<CLS_FieldValues> FieldValues = new List<CLS_FieldValues>();
                FieldValues.Add(new CLS_FieldValues(FieldName.uuid, gMaestraInfo.uuid, ModEnums.FieldType.Str));
                FieldValues.Add(new CLS_FieldValues(FieldName.RFCEmisor, gMaestraInfo.RFCEmisor, ModEnums.FieldType.Str));
                FieldValues.Add(new CLS_FieldValues(FieldName.RazonSocialEmisor, gMaestraInfo.RazonSocialEmisor, ModEnums.FieldType.Str));
                FieldValues.Add(new CLS_FieldValues(FieldName.RFCReceptor, gMaestraInfo.RFCReceptor, ModEnums.FieldType.Str));
                FieldValues.Add(new CLS_FieldValues(FieldName.RazonSocialReceptor, gMaestraInfo.RazonSocialReceptor, ModEnums.FieldType.Str));
                FieldValues.Add(new CLS_FieldValues(FieldName.Año, gMaestraInfo.Año.ToString(), ModEnums.FieldType.Int));
                FieldValues.Add(new CLS_FieldValues(FieldName.Mes, gMaestraInfo.Mes, ModEnums.FieldType.Str));
                FieldValues.Add(new CLS_FieldValues(FieldName.FechaTimbrado, gMaestraInfo.FechaTimbrado.ToString(), ModEnums.FieldType.Date));
                FieldValues.Add(new CLS_FieldValues(FieldName.Total, gMaestraInfo.Total.ToString(), ModEnums.FieldType.Int));
                FieldValues.Add(new CLS_FieldValues(FieldName.AgrupacionId, gMaestraInfo.AgrupacionId.ToString(), ModEnums.FieldType.Int));
                FieldValues.Add(new CLS_FieldValues(FieldName.FechaFacturacion, gMaestraInfo.FechaFacturacion.ToString(), ModEnums.FieldType.Date));
                FieldValues.Add(new CLS_FieldValues(FieldName.TipoComprobante, gMaestraInfo.TipoComprobante.ToString(), ModEnums.FieldType.Str));
                FieldValues.Add(new CLS_FieldValues(FieldName.Origen, gMaestraInfo.Origen.ToString(), ModEnums.FieldType.Str));
                // The bool is stored as an integer flag: true becomes "1" and false becomes "0".
                FieldValues.Add(new CLS_FieldValues(FieldName.Cancelado, (gMaestraInfo.Cancelado ? 1 : 0).ToString(), ModEnums.FieldType.Int));

                // The header table name decides whether the book is set up. If it is blank, the
                // update is skipped and Saved stays 0.
                CLS_MAESTRA objmaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                this.HeaderTableName = objmaestra.GetHeaderTableName(this.BookName);
                if (!string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    Saved = Functions.UpdateinBook(this.BookName, FieldValues, null, gMaestraInfo.ID, this.ConnectionString);
                }

                return Saved;
            }
            catch (Exception ex)
            {
                // Only the message is kept, with the method name as a prefix.
                throw new Exception(string.Format("UpdateMetadata: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Adds a new record with the same fields as UpdataMetadata, but through InsertinBook and
        /// with no key. It returns 0 for a null argument or a missing header table.
        /// </summary>
        public int InsertMetadata(CLS_gMaestraInfo gMaestraInfo)
        {
            try
            {
                int Saved = 0;

                if (gMaestraInfo == null) return 0;

                List<CLS_FieldValues> FieldValues = new List<CLS_FieldValues>();
                FieldValues.Add(new CLS_FieldValues(FieldName.uuid, gMaestraInfo.uuid, ModEnums.FieldType.Str));
                FieldValues.Add(new CLS_FieldValues(FieldName.RFCEmisor, gMaestraInfo.RFCEmisor, ModEnums.FieldType.Str));
                FieldValues.Add(new CLS_FieldValues(FieldName.RazonSocialEmisor, gMaestraInfo.RazonSocialEmisor, ModEnums.FieldType.Str));
                FieldValues.Add(new CLS_FieldValues(FieldName.RFCReceptor, gMaestraInfo.RFCReceptor, ModEnums.FieldType.Str));
                FieldValues.Add(new CLS_FieldValues(FieldName.RazonSocialReceptor, gMaestraInfo.RazonSocialReceptor, ModEnums.FieldType.Str));
                FieldValues.Add(new CLS_FieldValues(FieldName.Año, gMaestraInfo.Año.ToString(), ModEnums.FieldType.Int));
                FieldValues.Add(new CLS_FieldValues(FieldName.Mes, gMaestraInfo.Mes, ModEnums.FieldType.Str));
                FieldValues.Add(new CLS_FieldValues(FieldName.FechaTimbrado, gMaestraInfo.FechaTimbrado.ToString(), ModEnums.FieldType.Date));
                FieldValues.Add(new CLS_FieldValues(FieldName.Total, gMaestraInfo.Total.ToString(), ModEnums.FieldType.Int));
                FieldValues.Add(new CLS_FieldValues(FieldName.AgrupacionId, gMaestraInfo.AgrupacionId.ToString(), ModEnums.FieldType.Int));
                FieldValues.Add(new CLS_FieldValues(FieldName.FechaFacturacion, gMaestraInfo.FechaFacturacion.ToString(), ModEnums.FieldType.Date));
                FieldValues.Add(new CLS_FieldValues(FieldName.TipoComprobante, gMaestraInfo.TipoComprobante.ToString(), ModEnums.FieldType.Str));
                FieldValues.Add(new CLS_FieldValues(FieldName.Origen, gMaestraInfo.Origen.ToString(), ModEnums.FieldType.Str));
                FieldValues.Add(new CLS_FieldValues(FieldName.Cancelado, (gMaestraInfo.Cancelado ? 1 : 0).ToString(), ModEnums.FieldType.Int));

                CLS_MAESTRA objmaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                this.HeaderTableName = objmaestra.GetHeaderTableName(this.BookName);
                if (!string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    Saved = Functions.InsertinBook(this.BookName, FieldValues, null, this.ConnectionString);
                }

                return Saved;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("InsertMetadata: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns the NUM_DOC of a header row whose UUIDSAT equals UUID, ignoring rows with
        /// NUM_DOC of 0 or less. It returns 0 when nothing matches or the book has no header table.
        /// Unlike the other lookups, it keeps the table name in a local instead of HeaderTableName.
        /// </summary>
        public int GetIDByUUID(string UUID)
        {
            try
            {
                CLS_MAESTRA objmaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                string HeaderTable = objmaestra.GetHeaderTableName(this.BookName.ToString());
                if (!string.IsNullOrEmpty(HeaderTable))
                {
                    // Quotes are doubled, so a'b is searched as 'a''b'. A null UUID is formatted
                    // as an empty string, so the query compares UUIDSAT with ''. There is no ORDER
                    // BY, so if several rows share the UUID, the database's row order decides
                    // which one is returned.
                    DataTable dt = SqlHelper.ExecuteDatatable(string.Format("SELECT {0} FROM {1} WHERE ({2} = '{3}') AND (NUM_DOC > 0)", "Num_doc", HeaderTable, "UUIDSAT", UUID?.Replace("'", "''")), this.ConnectionString, 0);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        // int.Parse throws if the value is not numeric, and the catch below wraps
                        // that error.
                        return int.Parse(dt.Rows[0]["Num_Doc"].ToString());
                    }
                }
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectsByUUID: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Delegates to the base overload with the SAT field-name map. It runs on the connection
        /// passed in, not on this.ConnectionString, and returns the base result, which can be null.
        /// </summary>
        public CLS_gMaestraInfo GetEntityObjectsByUUID_Estatus(string UUID, string conn)
        {
            try
            {

                CLS_gMaestraInfo Obj = base.GetEntityObjectsByUUID_Estatus(UUID, new CLS_gMaestraSATFieldNames(), conn);
                if (Obj != null)
                {
                    return Obj;
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectsByUUID_Estatus: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Records a status change on the header row gMaestraInfo.ID. FechaCambioEstatusSAT gets
        /// the server time only if it is still null, so the first change time is kept.
        /// FechaCancelacionSAT is overwritten on every call. The argument is not null-checked, so a
        /// null ends up in the wrapped exception.
        /// </summary>
        public void ActualizarFechaEstatusSAT(CLS_gMaestraInfo gMaestraInfo)
        {
            try
            {
                CLS_MAESTRA obj = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                this.HeaderTableName = obj.GetHeaderTableName(this.BookName);
                if (!string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    // A FechaCancelacion whose year is 1, the DateTime default, is written as SQL
                    // NULL. Any other value is written as a quoted 'yyyy-MM-dd H:mm:ss' literal,
                    // where the hour has no leading zero, for example 9:05:00.
                    SqlHelper.ExecuteNonQuery(string.Format(@"update {0} set {1} = case when {1} is null then {2} else {1} end, {3} = {4} where num_doc = {5}",
                        this.HeaderTableName
                        , "FechaCambioEstatusSAT"
                        , "getDate()"
                        , "FechaCancelacionSAT"
                        , (gMaestraInfo.FechaCancelacion.Year == 1 ? "null" : string.Format("'{0}'", gMaestraInfo.FechaCancelacion.ToString("yyyy-MM-dd H:mm:ss")))
                        , gMaestraInfo.ID), ConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ActualizarFechaEstatus: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns every column of the header row with NUM_DOC = Id. An Id of 0 or less gives an
        /// empty table because of the NUM_DOC &gt; 0 filter. It returns null when the book has no
        /// header table.
        /// </summary>
        public DataTable GetEntityObject(int Id)
        {
            try
            {
                CLS_MAESTRA objmaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                this.HeaderTableName = objmaestra.GetHeaderTableName(this.BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    return SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE (NUM_DOC > 0) AND (NUM_DOC = {1}) ", HeaderTableName, Id), ConnectionString, 0);
                }
            }
            catch (Exception exn)
            {
                // The message is kept but the original exception type is replaced.
                throw new Exception(exn.Message);
            }
            return null;
        }

        /// <summary>
        /// Returns an empty DataTable that carries a table's columns: WHERE 1=0 matches no rows but
        /// still returns the schema. tipo "1" uses the book's header table and "2" its detail
        /// table. Any other value, including "3", treats Book itself as the table name.
        /// </summary>
        public DataTable GetTableSchema(string Book, string tipo)
        {
            try
            {
                CLS_MAESTRA objmaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                string Table = "";
                switch (tipo)
                {
                    case "1":
                        Table = objmaestra.GetHeaderTableName(Book);
                        break;
                    case "2":
                        Table = objmaestra.GetDetailTableName(Book);
                        break;
                    case "3":
                        Table = Book;
                        break;
                    default:
                        Table = Book;
                        break;
                }

                if (!string.IsNullOrEmpty(Table))
                {
                    return SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE 1=0 ", Table), ConnectionString, 0);
                }
            }
            catch (Exception)
            {
            }
            return null;
        }

        /// <summary>
        /// Returns the upper-cased UUIDs from gMaestraSat whose billing date, as ISO 8601 text
        /// (CONVERT style 126), starts with fecha. A year-month prefix selects a whole month, and a
        /// full date selects one day. A null fecha gives LIKE '%', which matches every non-null
        /// date. A DBNull UUIDSAT comes back as null in the list.
        /// </summary>
        public System.Collections.Generic.List<string> getuuids(string fecha)
        {
            return SqlHelper.ExecuteDatatable(string.Concat(new string[]
              {
                  "SELECT UPPER(UUIDSAT) as UUIDSAT FROM gMaestraSat WHERE CONVERT(VARCHAR(40), fechafacturacionsat, 126) like '",
                  fecha?.Replace("'", "''"),
                  "%'"
              }), this.ConnectionString, 0).AsEnumerable().Select(x => {
                  return x.Field<string>("UUIDSAT");
              }).ToList<string>();
        }

        /// <summary>
        /// Sends one T-SQL batch that builds a dynamic query over the gMaestra book's header table
        /// and loads its rows into #RESULT. It then sets ESTATUSSAT from gMaestraSAT by UUID and
        /// returns the rows. The header-table lookup runs before the try, so errors there are not
        /// rewrapped.
        /// </summary>
        public DataTable GetComprobantesRechazados(int ANIO,int MES,int FILTROFECHA,string ORIGEN)
        {
            StringBuilder sb = new StringBuilder();
            CLS_MAESTRA objmaestragsat = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
            string HeaderTable = objmaestragsat.GetHeaderTableName("gMaestra");

            try
            {
                sb.AppendLine("DECLARE @QUERY NVARCHAR(MAX)");
                sb.AppendLine("DECLARE @ANIO float");
                sb.AppendLine("DECLARE @MES float");
                sb.AppendLine("DECLARE @PORFECHATIMBRADO float");
                sb.AppendLine("DECLARE @ORIGEN nvarchar(MAX)");
                sb.AppendLine(string.Format("SET @ANIO ={0}", ANIO));
                sb.AppendLine(string.Format("SET @MES ={0}", MES));
                sb.AppendLine(string.Format("SET @PORFECHATIMBRADO ={0}", FILTROFECHA));
                // ORIGEN is a comma list. For "PROVEEDORES, CLIENTES", QuoteOrigenList gives
                // 'PROVEEDORES','CLIENTES'. The quotes are doubled again because the value sits
                // inside the @ORIGEN literal, so @ORIGEN holds 'PROVEEDORES','CLIENTES' when it is
                // spliced into IN (...).
                sb.AppendLine(string.Format("SET @ORIGEN ='{0}'", QuoteOrigenList(ORIGEN).Replace("'", "''")));

                // UUID is UNIQUE and NOT NULL, so duplicate or null UUIDs among the selected rows
                // make the INSERT raise an error.
                sb.AppendLine("CREATE TABLE #RESULT(IDGMAESTRA INT, UUID NVARCHAR(50) NOT NULL UNIQUE, ORIGEN NVARCHAR(50), TIPOCOMPROBANTE NVARCHAR(50), SERIE NVARCHAR(50), FOLIO NVARCHAR(50), RFC NVARCHAR(30), RAZONSOCIAL NVARCHAR(300), FECHATIMBRADO DATETIME, FECHAFACTURACION DATETIME, SUBTOTAL FLOAT, IVA FLOAT, TOTAL FLOAT, MONEDA NVARCHAR(50), TIPOCAMBIO FLOAT, ESTATUSSAT NVARCHAR(50), ESTATUSEMPRESA NVARCHAR(50), ESTATUSINTERNO NVARCHAR(100))");
                // Quotes are doubled here because this text is inside the N'...' string. Its 17
                // columns map by position to the INSERT list below. SUBTOTAL and IVA are filled
                // with 0, and ESTATUSSAT is left out until the UPDATE. For origin PROVEEDORES the
                // issuer's RFC and name are used; otherwise the receiver's are used.
                sb.AppendLine("SET @QUERY = N'");
                sb.AppendLine("SELECT NUM_DOC, UUID, ORIGEN, TIPOCOMPROBANTE, SERIE, FOLIO, ");
                sb.AppendLine("CASE WHEN ORIGEN = ''PROVEEDORES'' THEN RFCEMISOR ELSE RFCRECEPTOR END, CASE WHEN ORIGEN = ''PROVEEDORES'' THEN RAZONSOCIALEMISOR ELSE RAZONSOCIALRECEPTOR END, FECHATIMBRADO, FECHAFACTURACION, 0,0,TOTAL,");
                sb.AppendLine("MONEDA, TIPOCAMBIO, CASE WHEN CANCELADO = 0 THEN ''VIGENTE'' ELSE ''CANCELADO'' END,''RECHAZADA''");
                sb.AppendLine(string.Format("FROM {0} '",HeaderTable));
                sb.AppendLine("+ ");
                // A value of 1 in FILTROFECHA filters on the stamping date; any other value
                // filters on the billing date. Month and year both have to match.
                sb.AppendLine("CASE WHEN @PORFECHATIMBRADO = 1 THEN ' WHERE MONTH(FECHATIMBRADO) = ' + CONVERT(NVARCHAR, @MES) + ' AND YEAR(FECHATIMBRADO) = ' + CONVERT(NVARCHAR, @ANIO) + ' AND NUM_DOC > 0 AND ORIGEN IN ('+@ORIGEN+')'  ");
                sb.AppendLine("ELSE ' WHERE MONTH(FECHAFACTURACION) = ' + CONVERT(NVARCHAR, @MES) + ' AND YEAR(FECHAFACTURACION) = ' + CONVERT(NVARCHAR, @ANIO) + ' AND NUM_DOC > 0 AND ORIGEN IN ('+@ORIGEN+')' END");
                // Rows are kept only if the UUID is 36 characters long and the type, with null
                // read as empty, is not INGRESO, EGRESO, PAGO or TRASLADO.
                sb.AppendLine("+ ' AND LEN(UUID)=36  AND (ISNULL(TIPOCOMPROBANTE,'''')<>''INGRESO'' and ISNULL(TIPOCOMPROBANTE,'''')<>''EGRESO'' and ISNULL(TIPOCOMPROBANTE,'''')<>''PAGO'' and ISNULL(TIPOCOMPROBANTE,'''')<>''TRASLADO'')'");
                sb.AppendLine("");
                sb.AppendLine("INSERT INTO #RESULT(IDGMAESTRA, UUID, ORIGEN, TIPOCOMPROBANTE, SERIE, FOLIO, RFC, RAZONSOCIAL, FECHATIMBRADO, FECHAFACTURACION, SUBTOTAL, IVA, TOTAL, MONEDA, TIPOCAMBIO, ESTATUSEMPRESA, ESTATUSINTERNO)");
                sb.AppendLine("EXEC SP_EXECUTESQL @QUERY");
                sb.AppendLine("");
                sb.AppendLine("UPDATE #RESULT");
                // The collation is set so the temp-table UUID can be compared with UUIDSAT. Rows
                // with no match in gMaestraSAT keep ESTATUSSAT null.
                sb.AppendLine("SET #RESULT.ESTATUSSAT = CASE WHEN ISNULL(MAESTRA.CanceladoSAT,0) = 0 THEN 'VIGENTE' ELSE 'CANCELADO' END ");
                sb.AppendLine("FROM gMaestraSAT  MAESTRA WHERE #RESULT.UUID = MAESTRA.UUIDSAT COLLATE MODERN_SPANISH_CI_AS");
                sb.AppendLine("");
                sb.AppendLine("SELECT * FROM #RESULT");
                sb.AppendLine("");
                sb.AppendLine("DROP TABLE #RESULT");
                sb.AppendLine("");

                return SqlHelper.ExecuteDatatable(sb.ToString(), this.ConnectionString, 0);
            }
            catch (Exception ex)
            {

                throw new System.Exception(ex.Message);
            }
        }

        /// <summary>
        /// Splits on commas, trims spaces and any surrounding single quotes from each item, doubles
        /// inner quotes, and wraps each item in quotes. For example, " 'A' ,B" becomes 'A','B'. A
        /// null input returns an empty string.
        /// </summary>
        private static string QuoteOrigenList(string origen)
        {
            if (origen == null) return string.Empty;
            return string.Join(",", origen.Split(',').Select(x => "'" + x.Trim().Trim('\'').Replace("'", "''") + "'"));
        }

        /// <summary>
        /// Lists SAT records in a date range on the ConexionExporacion connection, not on
        /// this.ConnectionString. The same connection supplies the general configuration that picks
        /// the date column. That configuration is read before the try, so errors there are not
        /// rewrapped.
        /// </summary>
        public DataTable GetFacturasCanceladasFenreVik(string FHAINI, string FHAFIN, bool Verificar, string TipoComprobante,string RFCEmpresa,string ConexionExporacion, int IdConf)
        {
            StringBuilder sb = new StringBuilder();
            string where = string.Empty;
            string campofecha = string.Empty;
            CLS_GeneralConfig_BAL objcongeneral = new CLS_GeneralConfig_BAL { ConnectionString = ConexionExporacion };
            CLS_GeneralConfig_Info objgralinfo = objcongeneral.GetGeneralConfigInfo();


            try
            {
                // Only the exact text "Fecha de Timbrado" selects the stamping date. Any other
                // value, including null, uses the billing date.
                if (objgralinfo.TipoFecha == "Fecha de Timbrado")
                {
                    campofecha = "FechaTimbradoSAT";
                }
                else
                {
                    campofecha = "FechaFacturacionSAT";
                }

                // DATEADD(dd, DATEDIFF(dd, 0, x), 0) cuts times to midnight, so both ends of the
                // range are whole days. When Verificar is true, every record of the origin in the
                // range is returned. When it is false, only rows with CanceladoSAT = 1 and a
                // 36-character UUID are returned. TipoComprobante is compared with OrigenSAT.
                if (Verificar)
                    where = string.Format("  WHERE DATEADD(dd, DATEDIFF(dd, 0, {0}), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '{1}'), 0) and DATEADD(dd, DATEDIFF(dd, 0, '{2}'), 0) and OrigenSAT='{3}'"
                            , campofecha
                            , FHAINI?.Replace("'", "''")
                            , FHAFIN?.Replace("'", "''")
                            , TipoComprobante?.Replace("'", "''"));
                else
                    where = string.Format("  WHERE CanceladoSAT =1 AND DATEADD(dd, DATEDIFF(dd, 0, {0}), 0) BETWEEN DATEADD(dd, DATEDIFF(dd, 0, '{1}'), 0) and DATEADD(dd, DATEDIFF(dd, 0, '{2}'), 0) and LEN(UUIDSAT)=36 and OrigenSAT='{3}'"
                            , campofecha
                            , FHAINI?.Replace("'", "''")
                            , FHAFIN?.Replace("'", "''")
                            , TipoComprobante?.Replace("'", "''"));


                sb.AppendLine("SELECT UUIDSAT,TipoComprobanteSAT,OrigenSAT ,FolioSAT ,SerieSAT , RFCEmisorSAT  ,RazonSocialEmisorSAT, RFCReceptorSAT , RazonSocialReceptorSAT,ISNULL(IvaSAT,0) as IvaSAT ,ISNULL(SubtotalSAT,0) as SubtotalSAT,ISNULL(TotalSAT,0) as TotalSAT,FechaCancelacionSAT,");
                sb.AppendLine("case ");
                sb.AppendLine("when isnull(FechaCancelacionSAT,'')<>'' then ");
                // Builds FechaNum as yyyyMMdd. STR pads the month and day to two characters and
                // the spaces become zeros, so month 3 gives "03". A null cancellation date gives
                // '00000000'.
                sb.AppendLine("CAST(YEAR (FechaCancelacionSAT) AS nvarchar(10)) + CAST(REPLACE(STR(MONTH (FechaCancelacionSAT), 2), SPACE(1), '0') AS nvarchar (5)) +CAST(REPLACE(STR(DAY (FechaCancelacionSAT), 2), SPACE(1), '0') AS nvarchar (5))");
                sb.AppendLine("	else ");
                sb.AppendLine("		'00000000'");
                // Constant columns are added to every row: an empty Exportado, the company RFC and
                // IdConf.
                sb.AppendLine(string.Format("	end AS FechaNum,'' as Exportado,'{0}' as RFCEmpresa",RFCEmpresa?.Replace("'", "''")));
                sb.AppendLine(string.Format(",{0} as IdConf", IdConf));
                sb.AppendLine(string.Format("FROM gMaestraSAT"));
                sb.AppendLine(string.Format("{0}",where));
                return SqlHelper.ExecuteDatatable(sb.ToString(), ConexionExporacion, 0);
            }
            catch (Exception ex)
            {

                throw new System.Exception(ex.Message);
            }
        }
    }
}
