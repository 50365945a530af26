/*
 * Builds and runs SQL Server batches that fetch CFDI master rows, payments and credit notes. It
 * does so in an AuditaNet variant over SAT-side tables and a Guardata variant over gMaestra and
 * its companion tables. Each method resolves physical table names with
 * CLS_MAESTRA.GetHeaderTableName, splices them and escaped parameters into a resource script or a
 * StringBuilder batch, and runs it with SqlHelper.ExecuteDatatable. Methods that use one
 * SqlConnection share its session's # temp tables, so the readers of #TEMP_MAESTRA,
 * #TEMP_PAGOSTODOS and #TEMP_NOTASTODOS work only after those tables exist on that connection.
 * GetCFDIByUUID loads one CFDI, trying the SAT table before gMaestra.
 */
using DocumentFormat.OpenXml.Bibliography;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Data;
using System.Data.SqlClient;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        #region Methods

        /// <summary>
        /// Runs the AuditaNet vouchers-with-cancellations script for one month and origin on the
        /// caller's connection. Table names come from this.BookName, gComprobanteSATENC and
        /// eFactCancelacion. Returns true once the script has run. Returns false without touching
        /// the database when this.BookName resolves to an empty table name.
        /// </summary>
        public bool GetDTbyMesAñoCalculado2(string Mes, int Anio, bool IncludeCancelled, string Origen, ref SqlConnection Connection)
        {
            try
            {
                CLS_MAESTRA ClsMaestraDataLayer = new CLS_MAESTRA();
                ClsMaestraDataLayer.ConnectionString = ConnectionString;
                // Overwrites the inherited HeaderTableName, which keeps this book's resolved name
                // after the call.
                HeaderTableName = ClsMaestraDataLayer.GetHeaderTableName(this.BookName);

                string ComprobanteTablaName = ClsMaestraDataLayer.GetHeaderTableName("gComprobanteSATENC");
                string CancelacionesNotas = ClsMaestraDataLayer.GetHeaderTableName("eFactCancelacion");
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    string queryString = Properties.Resources.scr_ComprobantesAuditaNet_Cancelaciones.ToString();
                    queryString = queryString.Replace("<GMAESTRA>", HeaderTableName);
                    queryString = queryString.Replace("<CANCELACIONES>", CancelacionesNotas);
                    queryString = queryString.Replace("<GCOMPROBANTE>", ComprobanteTablaName);
                    // The filter is concatenated after the script's last character, before the @
                    // parameters are substituted, so it extends the script's final condition. A
                    // NULL in the cancelled column counts as 0, that is, not cancelled.
                    if (!IncludeCancelled)
                        queryString = queryString + (string.Format(" AND (ISNULL(Maestra.{0},0)=0) ;", this.FieldName.Cancelado));
                    queryString = queryString.Replace("@ANIO", Anio.ToString());
                    // The month goes in as a quoted literal with each single quote doubled: "Ene"
                    // becomes 'Ene' and null becomes ''. Replace is a plain text swap, so every
                    // occurrence of @MES is replaced, including one inside a longer token that
                    // starts with @MES.
                    queryString = queryString.Replace("@MES", "'" + (Mes ?? string.Empty).Replace("'", "''") + "'");
                    // The origin gets its single quotes doubled but no surrounding quotes, unlike
                    // @MES, so any quoting around @ORIGEN comes from the script text itself.
                    queryString = queryString.Replace("@ORIGEN", (Origen ?? string.Empty).Replace("'", "''"));
                    // The timeout is 1800 seconds, 30 minutes.
                    SqlHelper.ExecuteDatatable(queryString, Connection, 1800);

                    return true;
                }
            }
            catch (Exception ex)
            {
                // Callers receive a plain Exception that carries only the original message; the
                // original exception type and stack trace are not attached.
                throw new Exception(ex.Message);
            }

            return false;
        }

        /// <summary>
        /// Guardata counterpart of GetDTbyMesAñoCalculado2, with the same placeholder and parameter
        /// handling. Table names come from the fixed books gMaestra, gComprobanteEnc and
        /// eFactCancelacion. The cancellation column is the literal Cancelado rather than
        /// this.FieldName.Cancelado. Returns false only when gMaestra resolves to an empty name.
        /// </summary>
        public bool GetComprobantesGuardata(
            string Mes, int Anio, bool IncludeCancelled, string Origen, ref SqlConnection Connection)
        {
            try
            {
                CLS_MAESTRA ClsMaestraDataLayer = new CLS_MAESTRA();
                ClsMaestraDataLayer.ConnectionString = ConnectionString;

                // These book names are fixed and do not depend on this.BookName.
                string GMaestraName = ClsMaestraDataLayer.GetHeaderTableName("gMaestra");
                string ComprobanteTablaName = ClsMaestraDataLayer.GetHeaderTableName("gComprobanteEnc");
                string IntCFDI33TablaName = ClsMaestraDataLayer.GetHeaderTableName("eFactCancelacion");

                if (!string.IsNullOrEmpty(GMaestraName))
                {
                    string queryString = Properties.Resources.scr_ComprobantesGuardata_Cancelaciones.ToString();
                    queryString = queryString.Replace("<GMAESTRA>", GMaestraName);
                    queryString = queryString.Replace("<CANCELACIONES>", IntCFDI33TablaName);
                    queryString = queryString.Replace("<GCOMPROBANTE>", ComprobanteTablaName);
                    if (!IncludeCancelled)
                        queryString = queryString + (string.Format(" AND (ISNULL(Maestra.{0},0)=0) ;", "Cancelado"));
                    queryString = queryString.Replace("@ANIO", Anio.ToString());
                    queryString = queryString.Replace("@MES", "'" + (Mes ?? string.Empty).Replace("'", "''") + "'");
                    queryString = queryString.Replace("@ORIGEN", (Origen ?? string.Empty).Replace("'", "''"));
                    SqlHelper.ExecuteDatatable(queryString, Connection, 1800);

                    return true;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

            return false;
        }

        /// <summary>
        /// Runs the AuditaNet payments script and returns its rows, with a 900-second timeout. The
        /// payment and related-document tables are the books named by the payments DAL's BookName2
        /// and BookName3.
        /// </summary>
        public DataTable GetPagosAuditaNet(ref SqlConnection Connection)
        {
            try
            {
                CLS_ComplementosPagosSATDAL paymentsSatDAL = new CLS_ComplementosPagosSATDAL();
                CLS_MAESTRA MaestraDAL = new CLS_MAESTRA();
                string MaestraSatTableName = string.Empty;
                // BookName2 decides the master table. The value "ComplementosPagosPagoSAT" selects
                // the gMaestraSAT book (the Format call builds "gMaestraSAT"), and any other value
                // selects plain gMaestra.
                if (paymentsSatDAL.BookName2 == "ComplementosPagosPagoSAT")
                    MaestraSatTableName = MaestraDAL.GetHeaderTableName(string.Format("{0}SAT", "gMaestra"));
                else
                    MaestraSatTableName = MaestraDAL.GetHeaderTableName("gMaestra")
;
                string PaymentsTableName = MaestraDAL.GetHeaderTableName(paymentsSatDAL.BookName2);
                string PaymentsDocTableName = MaestraDAL.GetHeaderTableName(paymentsSatDAL.BookName3);

                // Only the three table placeholders are substituted; no year, month or origin is
                // passed to this script.
                string queryString = Properties.Resources.scr_PagosAuditaNet_Cancelaciones
                    .Replace("<GMAESTRA>", MaestraSatTableName)
                    .Replace("<PAGOS>", PaymentsTableName)
                    .Replace("<DOCUMENTOSREL>", PaymentsDocTableName);

                return SqlHelper.ExecuteDatatable(queryString, Connection, 900);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Guardata payments use the same three placeholders as GetPagosAuditaNet. Here they
        /// resolve from the fixed books gMaestra, ComplementosPagosPago and
        /// ComplementosPagosDoctoRelacionado, so no book choice is made.
        /// </summary>
        public DataTable GetPagosGuardata(ref SqlConnection Connection)
        {
            try
            {
                CLS_MAESTRA MaestraDAL = new CLS_MAESTRA();

                string MaestraTableName = MaestraDAL.GetHeaderTableName("gMaestra");
                string PaymentsTableName = MaestraDAL.GetHeaderTableName("ComplementosPagosPago");
                string PaymentsDocTableName = MaestraDAL.GetHeaderTableName("ComplementosPagosDoctoRelacionado");

                string queryString = Properties.Resources.scr_PagosGuardata_Cancelaciones;
                queryString = queryString
                    .Replace("<GMAESTRA>", MaestraTableName)
                    .Replace("<PAGOS>", PaymentsTableName)
                    .Replace("<DOCUMENTOSREL>", PaymentsDocTableName);

                return SqlHelper.ExecuteDatatable(queryString, Connection, 900);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Credit notes on the AuditaNet side. The master table is this instance's BookName, and
        /// the parent voucher table is the book of a new CLS_gComprobanteSAT_DAL.
        /// </summary>
        public DataTable GetNotasCreditoAuditaNet(int Anio, int Mes, ref SqlConnection Connection)
        {
            try
            {
                CLS_MAESTRA Maestra = new CLS_MAESTRA();
                string MaestraSatTableName = Maestra.GetHeaderTableName(BookName);
                // A fresh CLS_gComprobanteSAT_DAL is created only to read its BookName.
                string ParentTableName = Maestra.GetHeaderTableName(new CLS_gComprobanteSAT_DAL().BookName.ToString());


                string queryString = Properties.Resources.scr_NotasCreditoAuditaNet_Cancelaciones;
                queryString = queryString
                    .Replace("<GMAESTRA>", MaestraSatTableName)
                    .Replace("<GCOMPROBANTE>", ParentTableName);
                queryString = queryString.Replace("@ANIO", Anio.ToString());
                // Year and month go in as bare integers without quotes or padding; Anio 2024 and
                // Mes 3 become 2024 and 3.
                queryString = queryString.Replace("@MES", Mes.ToString());

                return SqlHelper.ExecuteDatatable(queryString, Connection, 900);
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
                CLS_MAESTRA Maestra = new CLS_MAESTRA();
                string MaestraTableName = Maestra.GetHeaderTableName("gMaestra");
                string ParentTableName = Maestra.GetHeaderTableName("gComprobanteENC");


                string queryString = Properties.Resources.scr_NotasCreditoGuardata_Cancelaciones;
                queryString = queryString
                    .Replace("<GMAESTRA>", MaestraTableName)
                    .Replace("<GCOMPROBANTE>", ParentTableName);

                // Anio 2024 with Mes 2 gives 2024-02-01, and the replacement below writes
                // '2024-02-01'. A month outside 1–12 or a year outside 1–9999 makes the
                // constructor throw ArgumentOutOfRangeException, which the catch rewraps.
                DateTime DateInitial = new DateTime(Anio, Mes, 1);

                queryString = queryString.Replace("@DATEINITIAL", "'" + DateInitial.ToString("yyyy-MM-dd") + "'");

                return SqlHelper.ExecuteDatatable(queryString, Connection, 900);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }



        /// <summary>
        /// Reads #TEMP_PAGOSTODOS, which must already exist in this connection's session, and drops
        /// #TEMPUUIDSPAGOS in the same batch. If a table is absent, the SqlException is rewrapped
        /// with the method name prefixed.
        /// </summary>
        public DataTable GetPagosCancelaciones(ref SqlConnection Connection)
        {
            try
            {
                string queryString = "SELECT * FROM #TEMP_PAGOSTODOS; DROP TABLE #TEMPUUIDSPAGOS;";
                return SqlHelper.ExecuteDatatable(queryString, Connection, 900);
            }
            catch (Exception ex)
            {
                throw new Exception("GetPagosCancelaciones: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns the rows held in #TEMP_NOTASTODOS on this connection's session and drops the
        /// listed temp tables in the same batch.
        /// </summary>
        public DataTable GetNotasCreditoCancelaciones(ref SqlConnection Connection)
        {
            try
            {
                StringBuilder queryString = new StringBuilder();
                queryString.AppendLine("SELECT * FROM #TEMP_NOTASTODOS;");
                queryString.AppendLine("DROP TABLE #UUIDSTEMP;");
                queryString.AppendLine("DROP TABLE #TEMPUUIDS;");
                queryString.AppendLine("DROP TABLE #RELACIONADOS;");

                return SqlHelper.ExecuteDatatable(queryString.ToString(), Connection, 900);
            }
            catch (Exception ex)
            {
                throw new Exception("GetPagosCancelaciones: " + ex.Message);
            }
        }

        /// <summary>
        /// Builds one T-SQL batch from vouchers with relation type 01 or 03 stamped on or after the
        /// first of the given month. It matches their related UUIDs against the UUIDs already in
        /// #TEMP_MAESTRA, splitting multi-UUID relation fields on the way. Each note's total is
        /// then prorated across its related documents. The result rows go into #TEMP_NOTASTODOS,
        /// which stays on the session, and are also returned.
        /// </summary>
        public DataTable GetNCDtByUUIDsCalculadoPaper(
            int Anio, int Mes, CLS_gMaestraInfo.FieldNames FieldsMaestra, CLS_gComprobanteInfo.FieldNames FieldsComprobante, ref SqlConnection Connection)
        {
            try
            {
                CLS_MAESTRA ClsMaestraDataLayer = new CLS_MAESTRA();

                string GMaestraTableTemp = string.Empty;
                string GComprobanteTableTemp = string.Empty;

                // With BookName gMaestraSAT the SAT pair of tables is used; any other book uses
                // gMaestra and gComprobanteENC.
                if (BookName == "gMaestraSAT")
                {
                    GMaestraTableTemp = ClsMaestraDataLayer.GetHeaderTableName(string.Format("{0}SAT", "gMaestra"));
                    GComprobanteTableTemp = ClsMaestraDataLayer.GetHeaderTableName("gComprobanteSATENC");
                }
                else
                {
                    GMaestraTableTemp = ClsMaestraDataLayer.GetHeaderTableName("gMaestra");
                    GComprobanteTableTemp = ClsMaestraDataLayer.GetHeaderTableName("gComprobanteENC");
                }

                StringBuilder sqlCommand = new StringBuilder();

                // This batch does not create #TEMP_MAESTRA, so it has to exist already on this
                // connection's session. Its UUID column is copied into #TEMPUUIDS under the master
                // uuid field name.
                sqlCommand.AppendLine(string.Format("SELECT UUID AS {0} INTO #TEMPUUIDS FROM #TEMP_MAESTRA;", FieldsMaestra.uuid));
                // Working table with one row per relation pair. UUIDFACT is the referring voucher,
                // UUIDREL the related one, TOTALREL the related document's master total, TOTAL the
                // sum of TOTALREL per UUIDFACT, and PROPORCIONAL the pair's percentage share.
                sqlCommand.AppendLine(string.Format("CREATE TABLE #UUIDSTEMP (UUIDFACT NVARCHAR(MAX), UUIDREL NVARCHAR(MAX), TOTAL FLOAT, TOTALREL FLOAT, PROPORCIONAL FLOAT) "));
                sqlCommand.AppendLine(string.Format("DECLARE @DATEINITIAL AS DATETIME"));
                sqlCommand.AppendLine(string.Format("DECLARE @V_UUIDREL AS NVARCHAR(MAX)"));
                sqlCommand.AppendLine(string.Format("DECLARE @V_UUID AS NVARCHAR(MAX)"));
                // Builds the first day of the month as a yyyyMMdd literal. Anio 2024 with Mes 3
                // gives '2024' + RIGHT('03', 2) + '01' = '20240301'. Mes 11 gives RIGHT('011', 2)
                // = '11'.
                sqlCommand.AppendLine(string.Format("SET @DATEINITIAL=CAST(CAST({0} AS NVARCHAR(4)) + RIGHT('0' + CAST({1} AS NVARCHAR(2)), 2) + '01' AS DATETIME)", Anio, Mes));
                // Relation fields exactly 36 characters long hold a single UUID and are copied
                // straight into #RELACIONADOS. Empty fields and fields shorter than 36 characters
                // are skipped here and by the cursor below.
                sqlCommand.AppendLine(string.Format("SELECT {0}, {1} INTO #RELACIONADOS FROM {2} WHERE NUM_DOC>0 AND {3} >=@DATEINITIAL AND ISNULL({1},'')<>'' AND ({4} = '01' OR {4} = '03') AND LEN(ISNULL({1},''))=36", FieldsComprobante.UUID, FieldsComprobante.CfdiRelacionadoUUID, GComprobanteTableTemp, FieldsComprobante.FechaTimbrado, FieldsComprobante.CfdiRelacionadoTipoRelacion));
                // Relation fields longer than 36 characters hold several UUIDs. The LOCAL cursor
                // walks them one row at a time so that each can be split.
                sqlCommand.AppendLine(string.Format("DECLARE #UUIDSRELATIONS CURSOR LOCAL FOR SELECT {0}, {1} FROM {2} WHERE NUM_DOC>0 AND {3} >=@DATEINITIAL AND ISNULL({1},'')<>'' AND ({4} = '01' OR {4} = '03') AND LEN(ISNULL({1},''))>36", FieldsComprobante.UUID, FieldsComprobante.CfdiRelacionadoUUID, GComprobanteTableTemp, FieldsComprobante.FechaTimbrado, FieldsComprobante.CfdiRelacionadoTipoRelacion));
                sqlCommand.AppendLine(string.Format("OPEN #UUIDSRELATIONS FETCH NEXT FROM #UUIDSRELATIONS INTO @V_UUID, @V_UUIDREL"));
                sqlCommand.AppendLine(string.Format("WHILE @@FETCH_STATUS = 0 BEGIN"));
                // dbo.Splitfn breaks the list on commas: a field 'A,B' for voucher X adds the rows
                // (X, A) and (X, B). Each Item is cast to the database default collation before
                // insertion.
                sqlCommand.AppendLine(string.Format("    INSERT INTO #RELACIONADOS SELECT @V_UUID, i.Item COLLATE DATABASE_DEFAULT FROM dbo.Splitfn(@V_UUIDREL, ',') as i"));
                sqlCommand.AppendLine(string.Format("    FETCH NEXT FROM #UUIDSRELATIONS INTO @V_UUID, @V_UUIDREL"));
                sqlCommand.AppendLine(string.Format("END"));
                sqlCommand.AppendLine(string.Format("CLOSE #UUIDSRELATIONS"));
                sqlCommand.AppendLine(string.Format("DEALLOCATE #UUIDSRELATIONS"));
                // Keeps only relations whose related UUID is one of the UUIDs in #TEMPUUIDS;
                // relations pointing anywhere else are dropped.
                sqlCommand.AppendLine(string.Format("INSERT INTO #UUIDSTEMP (UUIDFACT, UUIDREL)"));
                sqlCommand.AppendLine(string.Format("SELECT #RELACIONADOS.{0} , #TEMPUUIDS.{0} ", FieldsComprobante.UUID));
                sqlCommand.AppendLine(string.Format("FROM #RELACIONADOS INNER JOIN #TEMPUUIDS "));
                sqlCommand.AppendLine(string.Format("ON #RELACIONADOS.{0} = #TEMPUUIDS.{1}", FieldsComprobante.CfdiRelacionadoUUID, FieldsComprobante.UUID));
                sqlCommand.AppendLine(string.Format("--UPDATE #UUIDSTEMP SET #UUIDSTEMP.TOTAL = M.{2} FROM ({0} M INNER JOIN #UUIDSTEMP T ON M.{1}=T.UUIDFACT);", GMaestraTableTemp, FieldsMaestra.uuid, FieldsMaestra.Total));
                // Looks up each related document's total in the master table. COLLATE
                // DATABASE_DEFAULT aligns the tempdb string with the master column, since
                // differing collations in the comparison would raise a collation conflict. A
                // related UUID that is absent from the master leaves TOTALREL as NULL.
                sqlCommand.AppendLine(string.Format("UPDATE #UUIDSTEMP SET #UUIDSTEMP.TOTALREL = M.{2} FROM ({0} M INNER JOIN #UUIDSTEMP T ON M.{1}=T.UUIDREL COLLATE DATABASE_DEFAULT );", GMaestraTableTemp, FieldsMaestra.uuid, FieldsMaestra.Total));
                // TOTAL becomes the sum of TOTALREL over all rows that share a UUIDFACT. SUM
                // ignores NULLs, so a missing related total simply drops out of the sum.
                sqlCommand.AppendLine(string.Format("UPDATE #UUIDSTEMP SET #UUIDSTEMP.TOTAL = TT.TTT FROM (SELECT T.UUIDFACT, SUM(TOTALREL) AS TTT FROM #UUIDSTEMP T GROUP BY T.UUIDFACT) AS TT WHERE #UUIDSTEMP.UUIDFACT = TT.UUIDFACT COLLATE DATABASE_DEFAULT ;"));
                // The share is a percentage. Relations with totals 300 and 100 give TOTAL 400 and
                // PROPORCIONAL 75 and 25. A TOTAL of NULL or 0 yields 0 instead of a division by
                // zero.
                sqlCommand.AppendLine(string.Format("UPDATE #UUIDSTEMP SET #UUIDSTEMP.PROPORCIONAL = CASE WHEN ISNULL(#UUIDSTEMP.TOTAL,0)=0 THEN 0 ELSE (100 * #UUIDSTEMP.TOTALREL) / #UUIDSTEMP.TOTAL END; "));
                sqlCommand.AppendLine(string.Format("SELECT "));
                sqlCommand.AppendLine(string.Format("    MAESTRA.{0} AS [FechaPagoNC],", FieldsMaestra.FechaFacturacion)); // Fecha de emisión del CFDi de nota de crédito que ampara la devolución.
                sqlCommand.AppendLine(string.Format("    MAESTRA.{0} AS [UUIDNC],", FieldsMaestra.uuid));
                sqlCommand.AppendLine(string.Format("    ISNULL(MAESTRA.{0},'') AS [SerieNC],", FieldsMaestra.Serie));
                sqlCommand.AppendLine(string.Format("    ISNULL(MAESTRA.{0},'') AS [FolioNC],", FieldsMaestra.Folio));
                sqlCommand.AppendLine(string.Format("    CAST(ISNULL(MAESTRA.{0},0) AS FLOAT) AS [ImporteNC],", FieldsMaestra.Total));
                // The paid amount is the note's total times its share, rounded to two decimals: a
                // total of 200.00 with PROPORCIONAL 75 gives 150.00. A NULL share counts as 0,
                // which gives 0.00.
                sqlCommand.AppendLine(string.Format("    CAST(CAST(ISNULL(MAESTRA.{0},0) AS DECIMAL(19,2)) * (ISNULL(TEMP.PROPORCIONAL,0)/100) AS DECIMAL(19,2)) AS [ImporteNCPagado],", FieldsMaestra.Total));
                sqlCommand.AppendLine(string.Format("    Temp.UUIDRel AS [UUIDDoctoRelNC],"));
                sqlCommand.AppendLine(string.Format("    CAST(ISNULL(MAESTRA.{0},0) AS INT) AS [CanceladoNC],", FieldsMaestra.Cancelado));
                sqlCommand.AppendLine(string.Format("    ISNULL(MAESTRA.{0},'') AS [MonedaNC],", FieldsMaestra.Moneda));
                // A missing exchange rate defaults to 1, just as a missing cancelled flag becomes
                // 0 in CanceladoNC above.
                sqlCommand.AppendLine(string.Format("    ISNULL(MAESTRA.{0},1) AS [TipoCambioNC]", FieldsMaestra.TipoDeCambio));
                sqlCommand.AppendLine(string.Format("INTO #TEMP_NOTASTODOS "));
                // Produces one output row per relation pair, so a note related to two documents
                // appears twice, each with its own ImporteNCPagado.
                sqlCommand.AppendLine(string.Format("FROM {0} MAESTRA INNER JOIN #UUIDSTEMP TEMP ON MAESTRA.{1} = TEMP.UUIDFACT COLLATE DATABASE_DEFAULT ", GMaestraTableTemp, FieldsMaestra.uuid));
                sqlCommand.AppendLine(string.Format("ORDER BY [FechaPagoNC] ASC ;"));
                sqlCommand.AppendLine(string.Format("SELECT * FROM #TEMP_NOTASTODOS ;"));
                // Only #UUIDSTEMP and #TEMPUUIDS are dropped here; #RELACIONADOS and
                // #TEMP_NOTASTODOS remain on the session after the batch.
                sqlCommand.AppendLine(string.Format("DROP TABLE #UUIDSTEMP ;"));
                sqlCommand.AppendLine(string.Format("DROP TABLE #TEMPUUIDS ;"));

                // A copy of the generated batch is written to NotasDeCreditoTemp.txt before it
                // runs. An error while writing is caught below, and the query then never executes.
                CLS_FileAccess.WriteTextFile("NotasDeCreditoTemp.txt", sqlCommand.ToString());

                return SqlHelper.ExecuteDatatable(sqlCommand.ToString(), Connection, 1800); //= 30 Minutos
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetNCDtByUUIDsCalculadoPaper: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Selects every column of the rows in table BookName whose FieldName column equals UUID.
        /// Only the UUID value is quote-escaped; the table and column names go into the text as
        /// given. The query runs on ConnectionString instead of a caller connection. Inside this
        /// method the BookName parameter hides the inherited BookName.
        /// </summary>
        public DataTable GetDataCFDI(string UUID, string FieldName, string BookName)
        {
            try
            {
                StringBuilder queryString = new StringBuilder();
                queryString.AppendLine(string.Format("SELECT GM.* "));
                queryString.AppendLine(string.Format("FROM {0} GM ", BookName));
                queryString.AppendLine(string.Format("WHERE GM.{0} = '{1}' ", FieldName, (UUID ?? string.Empty).Replace("'", "''")));

                return SqlHelper.ExecuteDatatable(queryString.ToString(), ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetDataCFDI: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Loads a single CFDI by its folio fiscal. It first searches this book's table by the
        /// UUIDSAT column with the SAT field-name map. If nothing is found, it searches the
        /// gMaestra table by UUID with the base field-name map. Returns null when this book has no
        /// table name, and throws when neither table has the UUID.
        /// </summary>
        public CLS_gMaestraInfo GetCFDIByUUID(string UUID)
        {
            try
            {
                CLS_MAESTRA ClsMaestraDataLayer = new CLS_MAESTRA();
                ClsMaestraDataLayer.ConnectionString = ConnectionString;
                // Overwrites the inherited HeaderTableName; after a fallback it ends up holding
                // the gMaestra table name.
                HeaderTableName = ClsMaestraDataLayer.GetHeaderTableName(this.BookName);

                // FieldsName has to match the table the rows come from, so it is swapped to the
                // base map together with the fallback query below.
                CLS_gMaestraInfo.FieldNames FieldsName = new CLS_gMaestraSATFieldNames();
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    DataTable DT = this.GetDataCFDI(UUID, "UUIDSAT", HeaderTableName);
                    CLS_gMaestraInfo CFDI = new CLS_gMaestraInfo();
                    // A null or empty result triggers the fallback to gMaestra.
                    if (DT == null || !(DT.Rows.Count > 0))
                    {
                        HeaderTableName = ClsMaestraDataLayer.GetHeaderTableName("gMaestra");
                        if (string.IsNullOrEmpty(HeaderTableName))
                            throw new Exception("No se encontró el CFDI con el folio fiscal: " + UUID);

                        DT = this.GetDataCFDI(UUID, "UUID", HeaderTableName);
                        if (DT == null || !(DT.Rows.Count > 0))
                            throw new Exception("No se encontró el CFDI con el folio fiscal: " + UUID);

                        FieldsName = new CLS_gMaestraInfo.FieldNames();
                    }

                    // Every matching row is copied into the same CFDI object. With several
                    // matches, the last row wins for the unconditionally set fields. An optional
                    // field that is blank in a later row keeps the earlier row's value.
                    foreach (DataRow row in DT.Rows)
                    {
                        // Fields read without a guard throw on DBNull for numeric, boolean and
                        // date conversions, and the catch rewraps the error. For the unguarded
                        // string fields, Convert.ToString turns DBNull into an empty string.
                        CFDI.ID = Convert.ToInt32(row[FieldsName.ID]);
                        // Optional fields all follow this pattern: DBNull and blank or
                        // whitespace-only values are skipped, leaving the property at its prior
                        // value.
                        if (row[FieldsName.IdPDF] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.IdPDF])))
                            CFDI.IdPDF = Convert.ToInt32(row[FieldsName.IdPDF]);
                        CFDI.Año = Convert.ToInt32(row[FieldsName.Año]);
                        CFDI.Mes = Convert.ToString(row[FieldsName.Mes]);
                        if (row[FieldsName.Cancelado] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.Cancelado])))
                            CFDI.Cancelado = Convert.ToBoolean(row[FieldsName.Cancelado]);
                        CFDI.FechaTimbrado = Convert.ToDateTime(row[FieldsName.FechaTimbrado]);
                        CFDI.FechaFacturacion = Convert.ToDateTime(row[FieldsName.FechaFacturacion]);
                        CFDI.Origen = Convert.ToString(row[FieldsName.Origen]);
                        CFDI.uuid = Convert.ToString(row[FieldsName.uuid]);
                        CFDI.Serie = Convert.ToString(row[FieldsName.Serie]);
                        CFDI.Folio = Convert.ToString(row[FieldsName.Folio]);
                        CFDI.RFCEmisor = Convert.ToString(row[FieldsName.RFCEmisor]);
                        CFDI.RFCReceptor = Convert.ToString(row[FieldsName.RFCReceptor]);
                        CFDI.RazonSocialEmisor = Convert.ToString(row[FieldsName.RazonSocialEmisor]);
                        CFDI.RazonSocialReceptor = Convert.ToString(row[FieldsName.RazonSocialReceptor]);
                        CFDI.Subtotal = Convert.ToDouble(row[FieldsName.Subtotal]);
                        CFDI.Iva = Convert.ToDouble(row[FieldsName.Iva]);
                        CFDI.Total = Convert.ToDouble(row[FieldsName.Total]);
                        CFDI.TipoComprobante = Convert.ToString(row[FieldsName.TipoComprobante]);
                        CFDI.Moneda = Convert.ToString(row[FieldsName.Moneda]);
                        CFDI.TipoDeCambio = Convert.ToDouble(row[FieldsName.TipoDeCambio]);
                        if (row[FieldsName.Informacion] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.Informacion])))
                            CFDI.Informacion = Convert.ToString(row[FieldsName.Informacion]);
                        if (row[FieldsName.IsValid] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.IsValid])))
                            CFDI.IsValid = Convert.ToBoolean(row[FieldsName.IsValid]);
                        if (row[FieldsName.ClaveNomina] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.ClaveNomina])))
                            CFDI.ClaveNomina = Convert.ToString(row[FieldsName.ClaveNomina]);
                        if (row[FieldsName.TipoNomina] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.TipoNomina])))
                            CFDI.TipoNomina = Convert.ToString(row[FieldsName.TipoNomina]);
                        if (row[FieldsName.PeriodicidadPago] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.PeriodicidadPago])))
                            CFDI.PeriodicidadPago = Convert.ToString(row[FieldsName.PeriodicidadPago]);
                        if (row[FieldsName.FechaPago] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.FechaPago])))
                            CFDI.FechaPago = Convert.ToDateTime(row[FieldsName.FechaPago]);
                        if (row[FieldsName.PolizaGenerada] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.PolizaGenerada])))
                            CFDI.PolizaGenerada = Convert.ToBoolean(row[FieldsName.PolizaGenerada]);
                        if (row[FieldsName.FechaGeneracionPoliza] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.FechaGeneracionPoliza])))
                            CFDI.FechaGeneracionPoliza = Convert.ToDateTime(row[FieldsName.FechaGeneracionPoliza]);
                        if (row[FieldsName.CanceladoContabilizado] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.CanceladoContabilizado])))
                            CFDI.CanceladoContabilizado = Convert.ToBoolean(row[FieldsName.CanceladoContabilizado]);
                        if (row[FieldsName.AcuseCancelado] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.AcuseCancelado])))
                            CFDI.AcuseCancelado = Convert.ToString(row[FieldsName.AcuseCancelado]);
                        if (row[FieldsName.Descuento] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.Descuento])))
                            CFDI.Descuento = Convert.ToDouble(row[FieldsName.Descuento]);
                        if (row[FieldsName.ISHPorcentaje] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.ISHPorcentaje])))
                            CFDI.ISHPorcentaje = Convert.ToDouble(row[FieldsName.ISHPorcentaje]);
                        if (row[FieldsName.ISHImporte] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.ISHImporte])))
                            CFDI.ISHImporte = Convert.ToDouble(row[FieldsName.ISHImporte]);
                        // The version text is stored in both VersionCFDI and Version.
                        if (row[FieldsName.VersionCFDI] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.VersionCFDI])))
                        {
                            CFDI.VersionCFDI = Convert.ToString(row[FieldsName.VersionCFDI]);
                            CFDI.Version = Convert.ToString(row[FieldsName.VersionCFDI]);
                        }
                        if (row[FieldsName.FormaDePago] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.FormaDePago])))
                            CFDI.FormaDePago = Convert.ToString(row[FieldsName.FormaDePago]);
                        if (row[FieldsName.MetodoDePago] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.MetodoDePago])))
                            CFDI.MetodoDePago = Convert.ToString(row[FieldsName.MetodoDePago]);
                        if (row[FieldsName.EstatusSAT] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.EstatusSAT])))
                            CFDI.EstatusSAT = Convert.ToString(row[FieldsName.EstatusSAT]);
                        if (row[FieldsName.FechaIniSAT] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.FechaIniSAT])))
                            CFDI.FechaIniSAT = Convert.ToString(row[FieldsName.FechaIniSAT]);
                        if (row[FieldsName.FechaUltSAT] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.FechaUltSAT])))
                            CFDI.FechaUltSAT = Convert.ToString(row[FieldsName.FechaUltSAT]);
                        if (row[FieldsName.MontoPago] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.MontoPago])))
                            CFDI.MontoPago = Convert.ToDecimal(row[FieldsName.MontoPago]);
                        if (row[FieldsName.FechaCancelacion] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.FechaCancelacion])))
                            CFDI.FechaCancelacion = Convert.ToDateTime(row[FieldsName.FechaCancelacion]);
                        if (row[FieldsName.FechaCambioEstatus] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.FechaCambioEstatus])))
                            CFDI.FechaCambioEstatus = Convert.ToDateTime(row[FieldsName.FechaCambioEstatus]);
                        if (row[FieldsName.LugarExpedicion] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.LugarExpedicion])))
                            CFDI.LugarExpedicion = Convert.ToString(row[FieldsName.LugarExpedicion]);
                        if (row[FieldsName.Observaciones1] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.Observaciones1])))
                            CFDI.Observaciones1 = Convert.ToString(row[FieldsName.Observaciones1]);
                        if (row[FieldsName.Observaciones2] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.Observaciones2])))
                            CFDI.Observaciones2 = Convert.ToString(row[FieldsName.Observaciones2]);
                        if (row[FieldsName.Observaciones3] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.Observaciones3])))
                            CFDI.Observaciones3 = Convert.ToString(row[FieldsName.Observaciones3]);
                        if (row[FieldsName.Observaciones4] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.Observaciones4])))
                            CFDI.Observaciones4 = Convert.ToString(row[FieldsName.Observaciones4]);
                        if (row[FieldsName.Observaciones5] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[FieldsName.Observaciones5])))
                            CFDI.Observaciones5 = Convert.ToString(row[FieldsName.Observaciones5]);
                    }

                    // Reached only with at least one row, since an empty result throws above.
                    return CFDI;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetCFDIByUUID: {0}", ex.Message));
            }

            // Reached only when this.BookName resolves to an empty table name.
            return null;
        }
        
        #endregion
    }
}
