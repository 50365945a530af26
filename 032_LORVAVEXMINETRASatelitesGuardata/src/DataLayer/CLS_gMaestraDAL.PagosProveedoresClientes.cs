/*
 * Builds and runs data queries for the gMaestra book. One method only returns an unexecuted T-SQL
 * batch that lists payment documents for suppliers or customers with totals per UUID. The caller
 * must run that batch and supply the variables it references. The other methods read a table's
 * column layout, run a paged stored procedure, list UUIDs invoiced in a date range, and wrap an
 * emptied table for processing. Table names come from CLS_MAESTRA lookups keyed by book name, and
 * a satellite flag of 1 selects the SAT-suffixed set.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using LORVAVEX.MINETRA.Satelites.Guardata.Core;
using Microsoft.VisualBasic;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA.Book.Tools;


namespace LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
{
    public partial class CLS_gMaestraDAL
    {
        /// <summary>
        /// "gMaestra"
        /// </summary>
        public const string m_BookName = "gMaestra";

        /// <summary>
        /// Returns the same text as m_BookName, but the table lookups below use the constant, so
        /// overriding this does not change which tables they read.
        /// </summary>
        public virtual string BookName => "gMaestra";

        public string ConnectionString { get; set; }

        #region gpagosproveedoresclientes
        /// <summary>
        /// Satellite 1 selects the SAT tables and column names, and any other value selects the
        /// base ones. Only the exact, case-sensitive Origen "Proveedores" picks the emitter RFC and
        /// name columns; any other value picks the receptor ones. Origen is also the value matched
        /// against the Origen column.
        /// </summary>
        public string GetPagosProveedoresClientes(int Satellite, string Origen, EntityObjects.CLS_gMaestraInfo.FieldNames FieldsMaestra, EntityObjects.CLS_Pago.FieldNames FieldsPagosPago, EntityObjects.CLS_DoctoRelacionado.FieldNames FieldsDocumenRel)
        {
            string query = string.Empty;
            try
            {
                LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MAESTRA = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();

                string TableNamegMaestra = string.Empty, TableNamegMaestraPago = string.Empty, TablaConfigBrowser = string.Empty, query_fecha = string.Empty;

                if (Satellite == 1)
                {
                    TableNamegMaestra = MAESTRA.GetHeaderTableName(m_BookName + "SAT");
                    TableNamegMaestraPago = MAESTRA.GetHeaderTableName("ComplementosPagosPago" + "SAT");
                    TablaConfigBrowser = MAESTRA.GetHeaderTableName("SATBrowserConfig");
                    // The CASE has no END here because the SELECT that uses it appends one. Its
                    // result is a column name that is later spliced into the WHERE, not a date.
                    query_fecha = "case when TipoFecha = 'Fecha de Timbrado' then 'FechaTimbradoSAT' else 'FechaFacturacionSAT'";
                }
                else
                {
                    TableNamegMaestra = MAESTRA.GetHeaderTableName(m_BookName);
                    TableNamegMaestraPago = MAESTRA.GetHeaderTableName("ComplementosPagosPago");
                    TablaConfigBrowser = MAESTRA.GetHeaderTableName("gGeneralConfig");
                    query_fecha = "case when TipoFecha = 'Fecha de Timbrado' then 'FechaTimbrado' else 'FechaFacturacion'";
                }

                // Origen sits inside a literal nested in another literal, so each quote is written
                // as four. For example, O'Brien becomes O''''Brien, which the outer literal
                // reduces to O''Brien in @QUERY, and EXEC then reads it as O'Brien.
                string OrigenSql = (Origen ?? string.Empty).Replace("'", "''''");

                StringBuilder QUERYDB = new StringBuilder();


                QUERYDB.AppendLine(string.Format("DECLARE @PorFechaTimbrado NVARCHAR(20)"));
                QUERYDB.AppendLine(string.Format("DECLARE @QUERY NVARCHAR(MAX)"));
                // If the config table has no rows, the variable stays NULL. With
                // CONCAT_NULL_YIELDS_NULL on (the default), the 'N' branch then makes @QUERY NULL
                // and nothing is inserted.
                QUERYDB.AppendLine(string.Format("SELECT @PorFechaTimbrado = {0} END FROM {1} ", query_fecha, TablaConfigBrowser));
                QUERYDB.AppendLine(string.Format(""));
                // The RFC and name column names in #PAGO follow Origen, so the final SELECT must
                // use the same choice.
                QUERYDB.AppendLine(string.Format("CREATE TABLE #PAGO (NUM_DOC INT,FECHAPAGO DATETIME,FECHAFACTURACION datetime,FECHATIMBRADO datetime,{0} NVARCHAR(50) ,{1} NVARCHAR(1000) , SERIE NVARCHAR(50), FOLIO NVARCHAR(50),", Origen == "Proveedores" ? "RFCEmisor" : "RFCReceptor", Origen == "Proveedores" ? "RazonSocialEmisor" : "RazonSocialReceptor"));
                QUERYDB.AppendLine(string.Format("UUID NVARCHAR(100),CANCELADO NVARCHAR(2), TOTAL FLOAT)"));
                QUERYDB.AppendLine(string.Format(""));
                // Lines that start with -- are emitted as SQL comments and never run; only the
                // uncommented SET builds the insert.
                QUERYDB.AppendLine(string.Format("--SET @QUERY ='INSERT INTO #PAGO SELECT GM.NUM_DOC,CONVERT(DATETIME,PP.{9}),GM.{0},GM.{1},GM.{2} ,GM.{3}, GM.{4} , GM.{5} ,GM.{6}, GM.{7}, SUM (CAST (ISNULL(PP.{8},0) AS FLOAT))  ", FieldsMaestra.FechaFacturacion, FieldsMaestra.FechaTimbrado, Origen == "Proveedores" ? FieldsMaestra.RFCEmisor : FieldsMaestra.RFCReceptor, Origen == "Proveedores" ? FieldsMaestra.RazonSocialEmisor : FieldsMaestra.RazonSocialReceptor, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsMaestra.uuid, FieldsMaestra.Cancelado, FieldsPagosPago.Monto, FieldsPagosPago.FechaPago));
                // The literal opened here stays open across the next appends until the quote after
                // the join closes it, which is why inner quotes are doubled.
                QUERYDB.AppendLine(string.Format("SET @QUERY ='INSERT INTO #PAGO SELECT GM.NUM_DOC,CONVERT(DATETIME,PP.{8}),GM.{0},GM.{1},GM.{2},GM.{3},GM.{4},GM.{5},GM.{6},GM.{7}, ", FieldsMaestra.FechaFacturacion, FieldsMaestra.FechaTimbrado, Origen == "Proveedores" ? FieldsMaestra.RFCEmisor : FieldsMaestra.RFCReceptor, Origen == "Proveedores" ? FieldsMaestra.RazonSocialEmisor : FieldsMaestra.RazonSocialReceptor, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsMaestra.uuid, FieldsMaestra.Cancelado, FieldsPagosPago.FechaPago));
                // This window sum groups rows by the UUID with any trailing "-digit" removed. For
                // 'X-2', PATINDEX returns 2, so SUBSTRING('X-2',0,2) gives 'X'. With no match,
                // length LEN+1 from start 0 keeps the whole UUID. Because the window runs after
                // WHERE, each total covers only the filtered rows.
                QUERYDB.AppendLine(string.Format("SUM (CAST(ISNULL(PP.{0},0) AS FLOAT)) OVER (PARTITION BY SUBSTRING(GM.{1},0,IIF(PATINDEX(''%-[0-9]'',GM.{1}) <= 0, LEN(GM.{1})+1,PATINDEX(''%-[0-9]'',GM.{1})))) AS TOTAL", FieldsPagosPago.Monto, FieldsMaestra.uuid));
                // The LEFT JOIN keeps documents without payments as one row with a NULL payment
                // date and zero added. A document with several payments yields several rows, all
                // with the same TOTAL.
                QUERYDB.AppendLine(string.Format("FROM {0} GM LEFT OUTER JOIN {1} PP ON PP.{2}=GM.NUM_DOC'", TableNamegMaestra, TableNamegMaestraPago, FieldsPagosPago.OperacionId));
                // @PORFECHAPAGO, @AN_ACT, @MES and @VERCANCELADOS are not declared in this batch,
                // so whoever runs it must provide them. Any value other than 'N', NULL included,
                // takes the payment-date branch.
                QUERYDB.AppendLine(string.Format("IF (@PORFECHAPAGO='N') BEGIN "));
                // Year and month are cast to text and concatenated, so @MES 3 yields
                // "MONTH(GM.FechaTimbrado) =3" when the config picks the stamping date.
                QUERYDB.AppendLine(string.Format("    SET @QUERY = @QUERY + ' WHERE YEAR(GM.'+@PorFechaTimbrado+') ='+  CAST( @AN_ACT AS NVARCHAR(10))+' AND MONTH(GM.'+@PorFechaTimbrado+') =' + CAST ( @MES AS NVARCHAR(2))"));
                QUERYDB.AppendLine(string.Format("END ELSE BEGIN"));
                QUERYDB.AppendLine(string.Format("    SET @QUERY = @QUERY + ' WHERE YEAR(PP.{0}) = '+  CAST( @AN_ACT AS NVARCHAR(10))+' AND MONTH(PP.{0}) =' + CAST ( @MES AS NVARCHAR(2)) ", FieldsPagosPago.FechaPago));
                QUERYDB.AppendLine(string.Format("END"));
                QUERYDB.AppendLine(string.Format("--SET @QUERY = @QUERY + ' AND GM.{0}=''{1}'' AND GM.{2}=''PAGO'' AND LEN(GM.{3})<=36 '", FieldsMaestra.Origen, OrigenSql, FieldsMaestra.TipoComprobante, FieldsMaestra.uuid));
                // These conditions begin with AND, so they depend on one of the branches above
                // having appended the WHERE first.
                QUERYDB.AppendLine(string.Format("SET @QUERY = @QUERY + ' AND GM.{0}=''{1}'' AND GM.{2}=''PAGO'''", FieldsMaestra.Origen, OrigenSql, FieldsMaestra.TipoComprobante));
                // NULL cancellation flags count as not cancelled. A NULL @VERCANCELADOS makes the
                // test unknown, so cancelled documents are kept.
                QUERYDB.AppendLine(string.Format("IF (@VERCANCELADOS<>'S') SET @QUERY = @QUERY + ' AND ISNULL(GM.{0},0) = 0'", FieldsMaestra.Cancelado));
                QUERYDB.AppendLine(string.Format("--SET @QUERY = @QUERY + 'GROUP BY GM.NUM_DOC,CONVERT(DATETIME,PP.{8}),GM.{0},GM.{1},GM.{2} ,GM.{3}, GM.{4} , GM.{5} ,GM.{6}, GM.{7} '", FieldsMaestra.FechaFacturacion, FieldsMaestra.FechaTimbrado, Origen == "Proveedores" ? FieldsMaestra.RFCEmisor : FieldsMaestra.RFCReceptor, Origen == "Proveedores" ? FieldsMaestra.RazonSocialEmisor : FieldsMaestra.RazonSocialReceptor, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsMaestra.uuid, FieldsMaestra.Cancelado, FieldsPagosPago.FechaPago));
                QUERYDB.AppendLine(string.Format(""));
                // EXEC runs in a child scope that can see #PAGO but not this batch's variables,
                // which is why their values are spliced into the text.
                QUERYDB.AppendLine(string.Format("EXEC(@QUERY);"));
                QUERYDB.AppendLine(string.Format(""));
                QUERYDB.AppendLine(string.Format("--SELECT CAST(NUM_DOC AS NVARCHAR(10)) AS [NUM_DOC],FECHAPAGO AS [FECHA PAGO], FECHAFACTURACION AS [FECHAFACTURACION] ,FECHATIMBRADO  AS [FECHA TIMBRADO],{0}  AS [{1}] ,{2} AS [{3}], SERIE, FOLIO ,", Origen == "Proveedores" ? "RFCEmisor" : "RFCReceptor", Origen == "Proveedores" ? "RFCEmisor" : "RFC Receptor", Origen == "Proveedores" ? "RazonSocialEmisor" : "RazonSocialReceptor", Origen == "Proveedores" ? "Razon Social Emisor" : "Razon Social Receptor"));
                QUERYDB.AppendLine(string.Format("--UUID ,CANCELADO , TOTAL  FROM #PAGO ORDER BY NUM_DOC "));
                QUERYDB.AppendLine(string.Format("SELECT CAST(NUM_DOC AS NVARCHAR(10)) AS [NUM_DOC],CONVERT(DATE,FECHAPAGO,103) AS [FECHAPAGO], CONVERT(DATE,FECHAFACTURACION,103) AS [FECHAFACTURACION], CONVERT(DATE,FECHATIMBRADO,103) AS [FECHATIMBRADO],{0}  AS [{1}] ,{2} AS [{3}], SERIE, FOLIO ,", Origen == "Proveedores" ? "RFCEmisor" : "RFCReceptor", Origen == "Proveedores" ? "RFCEmisor" : "RFC Receptor", Origen == "Proveedores" ? "RazonSocialEmisor" : "RazonSocialReceptor", Origen == "Proveedores" ? "Razon Social Emisor" : "Razon Social Receptor"));
                // Dropping UUIDs longer than 36 characters removes the suffixed rows only after
                // their amounts have been added to their base UUID's TOTAL.
                QUERYDB.AppendLine(string.Format("UUID ,CANCELADO,TOTAL FROM #PAGO WHERE LEN(UUID)<=36 ORDER BY NUM_DOC "));
                // Dropping the temp table lets the batch be run again in the same session without
                // a create conflict.
                QUERYDB.AppendLine(string.Format("DROP TABLE #PAGO"));



                query = QUERYDB.ToString();

                return query;
            }
            catch (Exception ex)
            {

                throw ex;
            }
        }
        #endregion

        #region Documentos
        /// <summary>
        /// tipo "1" resolves the header table and "2" the detail table, "3" uses Book verbatim as
        /// the table name, and any other value returns null.
        /// </summary>
        public DataTable GetTableSchemaG(string Book, string tipo)
        {
            try
            {
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA BookTables = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                string TableName = string.Empty;
                switch (tipo)
                {
                    case "1":
                        TableName = BookTables.GetHeaderTableName(Book);
                        break;

                    case "2":
                        TableName = BookTables.GetDetailTableName(Book);
                        break;

                    case "3":
                        TableName = Book;
                        break;

                    default:
                        break;
                }

                if (!string.IsNullOrEmpty(TableName))
                {
                    // WHERE 1=0 returns no rows but keeps every column, so the DataTable carries
                    // only the schema.
                    string query = string.Format("SELECT * FROM {0} WHERE 1=0 ", TableName);

                    DataTable dt = SqlHelper.ExecuteDatatable(query, ConnectionString, 0);

                    return dt;
                }


                return null;
            }
            catch { }

            // Exceptions are swallowed above, so null means failure, an unknown tipo, or an empty
            // resolved name alike.
            return null;

        }

        #endregion

        #region SP


        /// <summary>
        /// This method uses CONFIG.SystemConnectionString, not the ConnectionString property, and
        /// the page number and size are passed as strings.
        /// </summary>
        public DataTable Comprobantes_Sat_Paginado(string Numero_pagina, string TamañoPagina, int Count, DateTime Fecha_inicial, DateTime fecha_final, string origen)
        {
            try
            {
                using (SqlConnection Conn = new SqlConnection(CONFIG.SystemConnectionString))
                using (SqlCommand Com = new SqlCommand("Csp_Comprobantes_Sat_Paginado", Conn))
                {
                DataSet Ds = new DataSet();


                Ds = new DataSet();
                Com.CommandType = CommandType.StoredProcedure;
                Com.CommandTimeout = 999;

                Conn.Open();
                Com.Parameters.Clear();
                Com.CommandType = CommandType.StoredProcedure;


                Com.Parameters.AddWithValue("@pag", Numero_pagina);
                Com.Parameters.AddWithValue("@tampag", TamañoPagina);
                Com.Parameters.AddWithValue("@count", Count);
                // Both dates are sent as month-first text without a time, so the procedure
                // receives whole days in that format.
                Com.Parameters.AddWithValue("@fhaini", Fecha_inicial.ToString("MM-dd-yyyy"));
                 Com.Parameters.AddWithValue("@fhafin", fecha_final.ToString("MM-dd-yyyy"));
                Com.Parameters.AddWithValue("@Origen", origen);
                using (SqlDataAdapter Da = new SqlDataAdapter(Com))
                    Da.Fill(Ds);
                // If Fill throws, the using blocks still release the connection and command.
                Conn.Close();

                // Only the first result set is returned; if the procedure yields none, execution
                // falls through to the null below.
                if ((Ds != null) && (Ds.Tables.Count > 0))
                    return Ds.Tables[0];
                }

              

            }

            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

            return null;
        }

        #endregion

        #region CFDIs
        /// <summary>
        /// The table name is resolved with ConnectionString, but the query itself runs against
        /// CONFIG.CONN_STRING_BOOK.
        /// </summary>
        public DataTable GetCFDIsInsertedG(DateTime fhaini, DateTime fhafin)
        {
            try
            {
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA BookTables = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                string TableName = string.Empty;

                TableName = BookTables.GetHeaderTableName(m_BookName);



                // The dateadd/datediff pairs cut both sides to midnight, so the range is inclusive
                // by whole days. An invoice issued late on the final day still matches. The ISO
                // text format is read the same whatever the server's language setting.
                string strsql1 = string.Format("select UUID from {0} where dateadd(dd, datediff(dd, 0, FechaFacturacion), 0) >= dateadd(dd, datediff(dd, 0, '{1}'), 0) AND dateadd(dd, datediff(dd, 0, FechaFacturacion), 0) <= dateadd(dd, datediff(dd, 0, '{2}'), 0) AND NUM_DOC > 0;", TableName, fhaini.ToString("yyyy-MM-ddTHH:mm:ss"), fhafin.ToString("yyyy-MM-ddTHH:mm:ss"));
                var results = SqlHelper.ExecuteDatatable(strsql1, CONFIG.CONN_STRING_BOOK);



                return results;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetCFDIsInserted: {0}", ex.Message));
            }
        }
        #endregion

        /// <summary>
        /// The returned book keeps dt's columns with its rows cleared, paired with the given book
        /// name.
        /// </summary>
        public GuardataBooks AddDTToProcessG(DataTable dt, string BookName)
        {
            GuardataBooks books = new GuardataBooks();
            books.DataContent = dt;
            books.DataContent.Rows.Clear();
            books.BookName = BookName;
            return books;

        }

    }
}
