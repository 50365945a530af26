/*
 * Builds SQL text for invoice, payment and credit-note listings over two sets of tables, the SAT
 * ones (gMaestraSAT, gComprobanteSATENC) and the plain ones (gMaestra, gComprobanteENC), and runs
 * it through SqlHelper. Most methods resolve physical table names through
 * CLS_MAESTRA.GetHeaderTableName and fill placeholders in resource scripts;
 * GetNCDtByUUIDsCalculadoPaper builds its whole script in code. State passes between methods only
 * through SQL Server temp tables on the caller's connection. GetNCDtByUUIDsCalculadoPaper reads
 * #TEMP_MAESTRA and leaves #TEMP_NOTASTODOS behind, and the Cancelaciones methods read and drop
 * such tables, so they must run on the same open connection after the scripts that create them.
 * Failures are rethrown as a plain Exception carrying only the message text, in some methods
 * prefixed with a name.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ComprobantesGuardata;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities;
using LORVAVEX.MINETRA.Satelites.Connector.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Data;
using System.Data.SqlClient;
using System.Security.Cryptography;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        /// <summary>
        /// Estimates the next identity value of the table named by BookName by reading
        /// IDENT_CURRENT on the caller's connection and transaction and adding one; for example, a
        /// last identity of 41 gives 42. The parameter hides the BookName property, and the name is
        /// embedded as a quoted literal with its single quotes doubled.
        /// </summary>
        public int GetNextId(string BookName, ref SqlConnection connection, ref SqlTransaction transacConnection)
        {
            try
            {
                object lastId = SqlHelper.ExecuteScalar("SELECT IDENT_CURRENT ('" + (BookName ?? string.Empty).Replace("'", "''") + "') AS Current_Identity;", connection, transacConnection);
                // IDENT_CURRENT yields NULL when the name resolves to no table the session can
                // see; that arrives here as DBNull, and the method then answers 1, as for an empty
                // table.
                if (lastId == null || lastId == DBNull.Value)
                {
                    return 1;
                }
                else
                {
                    return Convert.ToInt32(lastId) + 1;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetNextId: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Fills the header table for this.BookName and the gComprobanteSATENC and eFactCancelacion
        /// tables into the scr_ComprobantesAuditaNet_Cancelaciones script and runs it on the given
        /// connection. Returns true when the script ran and false when BookName resolves to an
        /// empty table name.
        /// </summary>
        public bool GetDTbyMesAñoCalculado2(string Mes, int Anio, bool IncludeCancelled, string Origen, ref System.Data.SqlClient.SqlConnection Connection)
        {
            try
            {
                CLS_MAESTRA Objct = new CLS_MAESTRA();
                Objct.ConnectionString = base.ConnectionString;
                // The resolved name is stored in HeaderTableName, so it stays on the instance
                // after the call.
                this.HeaderTableName = Objct.GetHeaderTableName(this.BookName);
                string comprobanteTable = Objct.GetHeaderTableName("gComprobanteSATENC");
                string cancelacionesTable = Objct.GetHeaderTableName("eFactCancelacion");
                if (!string.IsNullOrEmpty(this.HeaderTableName))
                {
                    string script = Properties.Resources.scr_ComprobantesAuditaNet_Cancelaciones;
                    script = script.Replace("<GMAESTRA>", this.HeaderTableName);
                    script = script.Replace("<CANCELACIONES>", cancelacionesTable);
                    script = script.Replace("<GCOMPROBANTE>", comprobanteTable);

                    // The cancelled filter is added after the script's last text, so the script
                    // must end inside a WHERE clause that aliases the header table as Maestra. A
                    // NULL in the cancelled column counts as not cancelled.
                    if (!IncludeCancelled)
                    {
                        script = script + $" AND (ISNULL(Maestra.{this.FieldName.Cancelado},0)=0) ;";
                    }
                    // @ANIO goes in as a bare number. @MES is wrapped in quotes with inner quotes
                    // doubled, so "07" becomes '07'. @ORIGEN gets its quotes doubled but no
                    // wrapping quotes, so the script text must supply them.
                    string Query = script.Replace("@ANIO", Anio.ToString()).Replace("@MES", "'" + (Mes ?? string.Empty).Replace("'", "''") + "'").Replace("@ORIGEN", (Origen ?? string.Empty).Replace("'", "''"));
                    // Passes 1800 here, where the payment and credit-note queries pass 900.
                    DataTable dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query, Connection, 1800);
                    return true;
                }
            }
            catch (Exception exception)
            {
                throw new Exception(exception.Message);
            }
            return false;
        }

        /// <summary>
        /// Follows the same flow as GetDTbyMesAñoCalculado2, but over the fixed tables gMaestra,
        /// gComprobanteEnc and eFactCancelacion with the Guardata script. It returns false only
        /// when gMaestra resolves to an empty name, and it leaves HeaderTableName untouched.
        /// </summary>
        public bool GetComprobantesGuardata(string Mes, int Anio, bool IncludeCancelled, string Origen, ref System.Data.SqlClient.SqlConnection Connection)
        {
            try
            {
                CLS_MAESTRA Objct = new CLS_MAESTRA();
                Objct.ConnectionString = base.ConnectionString;
                string maestraTable = Objct.GetHeaderTableName("gMaestra");
                string comprobanteTable = Objct.GetHeaderTableName("gComprobanteEnc");
                string cancelacionesTable = Objct.GetHeaderTableName("eFactCancelacion");
                if (!string.IsNullOrEmpty(maestraTable))
                {
                    string script = Properties.Resources.scr_ComprobantesGuardata_Cancelaciones;
                    script = script.Replace("<GMAESTRA>", maestraTable);
                    script = script.Replace("<CANCELACIONES>", cancelacionesTable);
                    script = script.Replace("<GCOMPROBANTE>", comprobanteTable);
                    if (!IncludeCancelled)
                    {
                        // The column name Cancelado is fixed here rather than taken from
                        // FieldName.
                        script = script + $" AND (ISNULL(Maestra.{"Cancelado"},0)=0) ;";
                    }
                    string Query = script.Replace("@ANIO", Anio.ToString()).Replace("@MES", "'" + (Mes ?? string.Empty).Replace("'", "''") + "'").Replace("@ORIGEN", (Origen ?? string.Empty).Replace("'", "''"));
                    DataTable dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query, Connection, 1800);
                    return true;
                }
            }
            catch (Exception exception)
            {
                throw new Exception(exception.Message);
            }
            return false;
        }

        /// <summary>
        /// Chooses the header table from a new CLS_ComplementosPagosSATDAL: when its BookName2 is
        /// ComplementosPagosPagoSAT the gMaestraSAT table is used, otherwise gMaestra. The payment
        /// and related-document tables come from its BookName2 and BookName3.
        /// </summary>
        public DataTable GetPagosAuditaNet(ref SqlConnection Connection)
        {
            try
            {
                CLS_ComplementosPagosSATDAL cls_ComplementosPagosSATDAL = new CLS_ComplementosPagosSATDAL();
                CLS_MAESTRA cls_MAESTRA = new CLS_MAESTRA();
                string text = string.Empty;

                if (cls_ComplementosPagosSATDAL.BookName2 == "ComplementosPagosPagoSAT")
                {
                    text = cls_MAESTRA.GetHeaderTableName(string.Format("{0}SAT", "gMaestra"));
                }
                else
                {
                    text = cls_MAESTRA.GetHeaderTableName("gMaestra");
                }

                string book = cls_MAESTRA.GetHeaderTableName(cls_ComplementosPagosSATDAL.BookName2);
                string book2 = cls_MAESTRA.GetHeaderTableName(cls_ComplementosPagosSATDAL.BookName3);

                // Only table placeholders are replaced, so this script takes no year, month or
                // origin values.
                string Query = (Properties.Resources.scr_PagosAuditaNet_Cancelaciones).Replace("<GMAESTRA>", text).Replace("<PAGOS>", book).Replace("<DOCUMENTOSREL>", book2);
                return SqlHelper.ExecuteDatatable(Query, Connection, 900);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Guardata counterpart of GetPagosAuditaNet, with the fixed tables gMaestra,
        /// ComplementosPagosPago and ComplementosPagosDoctoRelacionado.
        /// </summary>
        public DataTable GetPagosGuardata(ref SqlConnection Connection)
        {
            try
            {
                CLS_MAESTRA cls_MAESTRA = new CLS_MAESTRA();
                string book = cls_MAESTRA.GetHeaderTableName("gMaestra");
                string book2 = cls_MAESTRA.GetHeaderTableName("ComplementosPagosPago");
                string book3 = cls_MAESTRA.GetHeaderTableName("ComplementosPagosDoctoRelacionado");
                string Query = (Properties.Resources.scr_PagosGuardata_Cancelaciones).Replace("<GMAESTRA>", book).Replace("<PAGOS>", book2).Replace("<DOCUMENTOSREL>", book3);
                return SqlHelper.ExecuteDatatable(Query, Connection, 900);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Resolves this instance's book and the book of a new CLS_gComprobanteSAT_DAL. Year and
        /// month go in as bare integers, so a month of 7 becomes 7, not the quoted '07' used by the
        /// comprobante queries.
        /// </summary>
        public DataTable GetNotasCreditoAuditaNet(int Anio, int Mes, ref SqlConnection Connection)
        {
            try
            {
                CLS_MAESTRA cls_MAESTRA = new CLS_MAESTRA();
                string book = cls_MAESTRA.GetHeaderTableName(BookName);
                string book2 = cls_MAESTRA.GetHeaderTableName(new CLS_gComprobanteSAT_DAL().BookName.ToString());
                string Query = (Properties.Resources.scr_NotasCreditoAuditaNet_Cancelaciones).Replace("<GMAESTRA>", book).Replace("<GCOMPROBANTE>", book2).Replace("@ANIO", Anio.ToString()).Replace("@MES", Mes.ToString());
                return SqlHelper.ExecuteDatatable(Query, Connection, 900);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        public DataTable GetNotasCreditoGuardata(int Anio, int Mes, ref SqlConnection Connection)
        {
            try
            {
                CLS_MAESTRA cls_MAESTRA = new CLS_MAESTRA();
                string maestraTable = cls_MAESTRA.GetHeaderTableName("gMaestra");
                string comprobanteTable = cls_MAESTRA.GetHeaderTableName("gComprobanteENC");
                string script = (Properties.Resources.scr_NotasCreditoGuardata_Cancelaciones).Replace("<GMAESTRA>", maestraTable).Replace("<GCOMPROBANTE>", comprobanteTable);
                string dateParameter = "@DATEINITIAL";
                string quote = "'";
                // new DateTime throws for a month outside 1 to 12 or a year outside its range, and
                // the catch rethrows that with its message only.
                DateTime dateTime = new DateTime(Anio, Mes, 1);

                // Every @DATEINITIAL in the script becomes a quoted ISO date for the first day of
                // the month; for example, 2023 and 7 give '2023-07-01'.
                string Query = script.Replace(dateParameter, quote + dateTime.ToString("yyyy-MM-dd") + "'");
                return SqlHelper.ExecuteDatatable(Query, Connection, 900);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Temp tables belong to one SQL Server session, so this must run on the same open
        /// connection after a script there has created #TEMP_PAGOSTODOS and #TEMPUUIDSPAGOS. It
        /// returns the rows of the first table and drops the second, and if either is missing the
        /// batch fails with the prefixed message.
        /// </summary>
        public DataTable GetPagosCancelaciones(ref SqlConnection Connection)
        {
            try
            {
                string Query = "SELECT * FROM #TEMP_PAGOSTODOS; DROP TABLE #TEMPUUIDSPAGOS;";
                return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query, Connection, 900);
            }
            catch (Exception ex)
            {
                throw new Exception("GetPagosCancelaciones: " + ex.Message);
            }
        }

        /// <summary>
        /// Reads #TEMP_NOTASTODOS and drops three helper temp tables on the same connection. If any
        /// of them no longer exists, the whole batch fails.
        /// </summary>
        public DataTable GetNotasCreditoCancelaciones(ref SqlConnection Connection)
        {
            try
            {
                StringBuilder Query = new StringBuilder();
                Query.AppendLine("SELECT * FROM #TEMP_NOTASTODOS;");
                Query.AppendLine("DROP TABLE #UUIDSTEMP;");
                Query.AppendLine("DROP TABLE #TEMPUUIDS;");
                Query.AppendLine("DROP TABLE #RELACIONADOS;");
                return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query.ToString(), Connection, 900);
            }
            catch (Exception ex)
            {
                throw new Exception("GetPagosCancelaciones: " + ex.Message);
            }
        }

        /// <summary>
        /// Computes, for each credit note related to a UUID listed in #TEMP_MAESTRA, the share of
        /// the note's total that falls on each related document. It returns those rows and also
        /// leaves them in #TEMP_NOTASTODOS. A BookName of gMaestraSAT selects the SAT tables and
        /// any other value the plain ones, and #TEMP_MAESTRA must already exist on the connection.
        /// </summary>
        public DataTable GetNCDtByUUIDsCalculadoPaper(int Anio, int Mes, CLS_gMaestraInfo.FieldNames FieldsMaestra, CLS_gComprobanteInfo.FieldNames FieldsComprobante, ref SqlConnection Connection)
        {
            try
            {
                CLS_MAESTRA cls_MAESTRA = new CLS_MAESTRA();
                string book = string.Empty;
                string book2 = string.Empty;
                if (BookName == "gMaestraSAT")
                {
                    book = cls_MAESTRA.GetHeaderTableName(string.Format("{0}SAT", "gMaestra"));
                    book2 = cls_MAESTRA.GetHeaderTableName("gComprobanteSATENC");
                }
                else
                {
                    book = cls_MAESTRA.GetHeaderTableName("gMaestra");
                    book2 = cls_MAESTRA.GetHeaderTableName("gComprobanteENC");
                }
                
                StringBuilder sentencias = new StringBuilder();
                // #TEMPUUIDS names its column after FieldsMaestra.uuid, but later joins use
                // FieldsComprobante.UUID, so both must spell the same column name.
                sentencias.AppendLine(string.Format("SELECT UUID AS {0} INTO #TEMPUUIDS FROM #TEMP_MAESTRA;", FieldsMaestra.uuid));
                sentencias.AppendLine(string.Format("CREATE TABLE #UUIDSTEMP (UUIDFACT NVARCHAR(MAX), UUIDREL NVARCHAR(MAX), TOTAL FLOAT, TOTALREL FLOAT, PROPORCIONAL FLOAT) "));
                sentencias.AppendLine(string.Format("DECLARE @DATEINITIAL AS DATETIME"));
                sentencias.AppendLine(string.Format("DECLARE @V_UUIDREL AS NVARCHAR(MAX)"));
                sentencias.AppendLine(string.Format("DECLARE @V_UUID AS NVARCHAR(MAX)"));                
                // Builds the first day of the given month from the numbers, for example 2023 and 7
                // give 20230701. A month outside 1 to 12 makes the cast fail in SQL.
                sentencias.AppendLine(string.Format("SET @DATEINITIAL=CAST(CAST({0} AS NVARCHAR(4)) + RIGHT('0' + CAST({1} AS NVARCHAR(2)), 2) + '01' AS DATETIME)", Anio, Mes));
                // Collects single-valued relations: comprobantes stamped on or after the month
                // start, with relation type 01 or 03, whose related field holds exactly 36
                // characters, one UUID each.
                sentencias.AppendLine(string.Format(@"SELECT {0}, {1} INTO #RELACIONADOS FROM {2} WHERE NUM_DOC>0 AND {3} >=@DATEINITIAL AND ISNULL({1},'')<>'' AND ({4} = '01' OR {4} = '03') AND LEN(ISNULL({1},''))=36", FieldsComprobante.UUID, FieldsComprobante.CfdiRelacionadoUUID, book2, FieldsComprobante.FechaTimbrado, FieldsComprobante.CfdiRelacionadoTipoRelacion));
                // Related fields longer than 36 characters hold several comma-separated UUIDs. The
                // cursor splits each one through dbo.Splitfn into one #RELACIONADOS row per UUID.
                sentencias.AppendLine(string.Format(@"DECLARE #UUIDSRELATIONS CURSOR LOCAL FOR SELECT {0}, {1} FROM {2} WHERE NUM_DOC>0 AND {3} >=@DATEINITIAL AND ISNULL({1},'')<>'' AND ({4} = '01' OR {4} = '03') AND LEN(ISNULL({1},''))>36", FieldsComprobante.UUID, FieldsComprobante.CfdiRelacionadoUUID, book2, FieldsComprobante.FechaTimbrado, FieldsComprobante.CfdiRelacionadoTipoRelacion));
                sentencias.AppendLine(string.Format("OPEN #UUIDSRELATIONS FETCH NEXT FROM #UUIDSRELATIONS INTO @V_UUID, @V_UUIDREL"));
                sentencias.AppendLine(string.Format("WHILE @@FETCH_STATUS = 0 BEGIN"));
                // COLLATE DATABASE_DEFAULT aligns tempdb text with the database collation so the
                // later comparisons do not raise a collation conflict.
                sentencias.AppendLine(string.Format("    INSERT INTO #RELACIONADOS SELECT @V_UUID, i.Item COLLATE DATABASE_DEFAULT FROM dbo.Splitfn(@V_UUIDREL, ',') as i"));
                sentencias.AppendLine(string.Format("    FETCH NEXT FROM #UUIDSRELATIONS INTO @V_UUID, @V_UUIDREL"));
                sentencias.AppendLine(string.Format("END"));
                sentencias.AppendLine(string.Format("CLOSE #UUIDSRELATIONS"));
                sentencias.AppendLine(string.Format("DEALLOCATE #UUIDSRELATIONS"));
                // Keeps only relations whose related UUID appears in #TEMPUUIDS. UUIDFACT holds
                // the note's UUID and UUIDREL the related document's UUID.
                sentencias.AppendLine(string.Format("INSERT INTO #UUIDSTEMP (UUIDFACT, UUIDREL)"));
                sentencias.AppendLine(string.Format("SELECT #RELACIONADOS.{0} , #TEMPUUIDS.{0} ", FieldsComprobante.UUID));
                sentencias.AppendLine(string.Format("FROM #RELACIONADOS INNER JOIN #TEMPUUIDS "));
                sentencias.AppendLine(string.Format("ON #RELACIONADOS.{0} = #TEMPUUIDS.{1}", FieldsComprobante.CfdiRelacionadoUUID, FieldsComprobante.UUID));
                sentencias.AppendLine(string.Format("--UPDATE #UUIDSTEMP SET #UUIDSTEMP.TOTAL = M.{2} FROM ({0} M INNER JOIN #UUIDSTEMP T ON M.{1}=T.UUIDFACT);", book, FieldsMaestra.uuid, FieldsMaestra.Total));
                // TOTALREL takes each related document's total from the header table; a UUID not
                // found there stays NULL, and SUM ignores it.
                sentencias.AppendLine(string.Format("UPDATE #UUIDSTEMP SET #UUIDSTEMP.TOTALREL = M.{2} FROM ({0} M INNER JOIN #UUIDSTEMP T ON M.{1}=T.UUIDREL COLLATE DATABASE_DEFAULT );", book, FieldsMaestra.uuid, FieldsMaestra.Total));
                // TOTAL is the sum of TOTALREL over a note's rows, and PROPORCIONAL is each row's
                // percentage of it. For a note relating documents of 300 and 100, TOTAL is 400 and
                // the shares are 75 and 25; a zero or NULL TOTAL gives 0.
                sentencias.AppendLine(string.Format("UPDATE #UUIDSTEMP SET #UUIDSTEMP.TOTAL = TT.TTT FROM (SELECT T.UUIDFACT, SUM(TOTALREL) AS TTT FROM #UUIDSTEMP T GROUP BY T.UUIDFACT) AS TT WHERE #UUIDSTEMP.UUIDFACT = TT.UUIDFACT COLLATE DATABASE_DEFAULT ;"));
                sentencias.AppendLine(string.Format("UPDATE #UUIDSTEMP SET #UUIDSTEMP.PROPORCIONAL = CASE WHEN ISNULL(#UUIDSTEMP.TOTAL,0)=0 THEN 0 ELSE (100 * #UUIDSTEMP.TOTALREL) / #UUIDSTEMP.TOTAL END; "));
                sentencias.AppendLine(string.Format("SELECT "));
                sentencias.AppendLine(string.Format("    MAESTRA.{0} AS [FechaPagoNC],", FieldsMaestra.FechaFacturacion));
                sentencias.AppendLine(string.Format("    MAESTRA.{0} AS [UUIDNC],", FieldsMaestra.uuid));
                sentencias.AppendLine(string.Format("    ISNULL(MAESTRA.{0},'') AS [SerieNC],", FieldsMaestra.Serie));
                sentencias.AppendLine(string.Format("    ISNULL(MAESTRA.{0},'') AS [FolioNC],", FieldsMaestra.Folio));
                sentencias.AppendLine(string.Format("    CAST(ISNULL(MAESTRA.{0},0) AS FLOAT) AS [ImporteNC],", FieldsMaestra.Total));
                // Splits the note's own total by its share, rounded to two decimals. A note of 50
                // with shares of 75 and 25 gives 37.50 and 12.50.
                sentencias.AppendLine(string.Format("    CAST(CAST(ISNULL(MAESTRA.{0},0) AS DECIMAL(19,2)) * (ISNULL(TEMP.PROPORCIONAL,0)/100) AS DECIMAL(19,2)) AS [ImporteNCPagado],", FieldsMaestra.Total));
                sentencias.AppendLine(string.Format("    Temp.UUIDRel AS [UUIDDoctoRelNC],"));
                sentencias.AppendLine(string.Format("    CAST(ISNULL(MAESTRA.{0},0) AS INT) AS [CanceladoNC],", FieldsMaestra.Cancelado));
                sentencias.AppendLine(string.Format("    ISNULL(MAESTRA.{0},'') AS [MonedaNC],", FieldsMaestra.Moneda));
                sentencias.AppendLine(string.Format("    ISNULL(MAESTRA.{0},1) AS [TipoCambioNC]", FieldsMaestra.TipoDeCambio));
                sentencias.AppendLine(string.Format("INTO #TEMP_NOTASTODOS "));
                // The inner join drops notes that have no row in #UUIDSTEMP, and a note relating
                // several documents yields one row per document.
                sentencias.AppendLine(string.Format("FROM {0} MAESTRA INNER JOIN #UUIDSTEMP TEMP ON MAESTRA.{1} = TEMP.UUIDFACT COLLATE DATABASE_DEFAULT ", book, FieldsMaestra.uuid));
                sentencias.AppendLine(string.Format("ORDER BY [FechaPagoNC] ASC ;"));
                sentencias.AppendLine(string.Format("SELECT * FROM #TEMP_NOTASTODOS ;"));
                // #TEMP_NOTASTODOS and #RELACIONADOS remain on the connection after this batch.
                sentencias.AppendLine(string.Format("DROP TABLE #UUIDSTEMP ;"));
                sentencias.AppendLine(string.Format("DROP TABLE #TEMPUUIDS ;"));
                // The exact script text is written to NotasDeCreditoTemp.txt before it runs.
                CLS_FileAccess.WriteTextFile("NotasDeCreditoTemp.txt", sentencias.ToString());
                return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sentencias.ToString(), Connection, 1800);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetNCDtByUUIDsCalculadoPaper: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns every column of the rows in table BookName whose FieldName column equals UUID.
        /// The BookName parameter hides the property of the same name. The table and field names
        /// are inserted as given, while UUID is quoted with its quotes doubled.
        /// </summary>
        public DataTable GetDataCFDI(string UUID, string FieldName, string BookName)
        {
            try
            {
                StringBuilder sentencias = new StringBuilder();
                sentencias.AppendLine(String.Format("SELECT GM.* "));
                sentencias.AppendLine(String.Format("FROM {0} GM ", BookName));
                sentencias.AppendLine(String.Format("WHERE GM.{0} = '{1}' ", FieldName, (UUID ?? string.Empty).Replace("'", "''")));
                // Runs on a connection built from base.ConnectionString rather than a caller's
                // connection, so temp tables created in another session are not visible here.
                return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sentencias.ToString(), base.ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetDataCFDI: {0}", ex.Message));
            }
        }
    }
}
