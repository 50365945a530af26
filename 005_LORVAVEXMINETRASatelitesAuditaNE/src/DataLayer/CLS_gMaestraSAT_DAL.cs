/*
 * Builds report tables and entity objects from the GMAESTRASAT voucher table and the related
 * header tables it is joined to. Most methods first ask a CLS_MAESTRA instance, which is given
 * this object's ConnectionString, to resolve a logical book name into a physical table name. That
 * name is then spliced into an ad hoc SQL batch, or the method instead calls a stored procedure
 * with parameters. The methods return a DataTable, a single CLS_gMaestraInfo, or a list of them,
 * mapping rows through base.GetEntityObjects with a field-name map. Failures caught inside each
 * try block are rethrown as a new Exception built from the caught message.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using System.Windows.Forms;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        private CLS_GeneralConfig_Info generalConfig;

        public const string ProcedureName = "Delete_UUIDS_Exis_AuditaNET";

        public const string CodeProcedure = "PROC_DEL_UUIDA";

        /// <summary>
        /// Logical book name handed to GetHeaderTableName by GetEntityObjects and
        /// GetEntityObjectsbyMesAñoNewSP to find the header table they read.
        /// </summary>
        public override string BookName
        {
            get
            {
                return "gMaestraSAT";
            }
        }

        /// <summary>
        /// Casts the inherited fieldname value to the FieldNames type.
        /// GetEntityObjectsbyMesAñoNewSP passes this map when converting each result row into an
        /// entity.
        /// </summary>
        public override CLS_gMaestraInfo.FieldNames FieldName
        {
            get
            {
                return (CLS_gMaestraInfo.FieldNames)fieldname;
            }
        }

        public bool IsMISATIX { get; set; }

        //***********************************************************************************
        //Método para el reporte de RelacionComprobantes 5/OCT/2020                        //
        //***********************************************************************************
        public DataTable GetComprobantesConPagosNotas(int ANIO, int MES, DateTime DateDay)
        {
            //DESDE LA VERSION 3.3 UTILIZA TABLAS DIFERENTES PARA COMPLEMENTOS Y PAGOS
            //LAS TABLAS SE OBTIENEN POR MEDIO DE LA EXPRESION 'GetHeaderTableName'

            System.Text.StringBuilder b = new System.Text.StringBuilder();
            // A separate CLS_MAESTRA on the same connection, used only to resolve the two
            // payment-complement table names below.
            var pagosNotas = new CLS_MAESTRA { ConnectionString = this.ConnectionString };

            // Both names are resolved before the try block, so a failure here reaches the caller
            // as the original exception, without the rewrapping done in the catch.
            string headertablename_DoctoRel = pagosNotas.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
            string headertablename_Pago = pagosNotas.GetHeaderTableName("ComplementosPagosPagoSAT");


            try
            {
                // Step one copies the month's vouchers into #TEMP_MAESTRASAT. Most text columns
                // default to '' and the discount and total default to 0, so those report columns
                // never hold NULL.
                b.AppendLine("SELECT GMAESTRASAT.NUM_DOC AS [ID],");
                b.AppendLine("ISNULL(GMAESTRASAT.ORIGENSAT,'') AS [ORIGEN],");
                // A client-origin 'INGRESO' is emitted as ' INGRESO' with a leading space; every
                // other type, and every supplier voucher, keeps its stored value.
                b.AppendLine("CASE WHEN GMAESTRASAT.ORIGENSAT = 'CLIENTES' THEN CASE WHEN GMAESTRASAT.TIPOCOMPROBANTESAT ='INGRESO' THEN ' INGRESO'  ELSE GMAESTRASAT.TIPOCOMPROBANTESAT END ELSE");
                b.AppendLine("GMAESTRASAT.TIPOCOMPROBANTESAT END AS [TIPOCOMPROBANTE],");
                // Only 'PUE' and 'PPD' get their long labels, each with a leading space. Any other
                // method, NULL included, falls to ELSE and becomes 'OTROS'.
                b.AppendLine("CASE GMAESTRASAT.METODODEPAGOSAT WHEN 'PUE' THEN ' PUE - PAGO EN UNA SOLA EXHIBICIÓN' WHEN 'PPD' THEN ' PPD - PAGO PARCIAL O DIFERIDO' ELSE 'OTROS' END  AS [METODODEPAGO],");
                b.AppendLine("ISNULL(GMAESTRASAT.MONEDASAT,'') AS [MONEDA],");
                b.AppendLine("ISNULL(GMAESTRASAT.SERIESAT,'') AS [SERIE],");
                b.AppendLine("ISNULL(FOLIOSAT,'') AS [FOLIO],");
                b.AppendLine("GMAESTRASAT.FECHAFACTURACIONSAT AS [FECHA EMISION],");
                b.AppendLine("FECHATIMBRADOSAT AS [FECHA TIMBRADO],");
                b.AppendLine("ISNULL(GMAESTRASAT.RFCEMISORSAT,'') AS [RFC EMISOR],");
                b.AppendLine("ISNULL(GMAESTRASAT.RAZONSOCIALEMISORSAT,'') AS [RAZON SOCIAL EMISOR],");
                b.AppendLine("ISNULL(GMAESTRASAT.RFCRECEPTORSAT,'') AS [RFC RECEPTOR],");
                b.AppendLine("ISNULL(GMAESTRASAT.RAZONSOCIALRECEPTORSAT,'') AS [RAZON SOCIAL RECEPTOR],");
                b.AppendLine("ISNULL(GMAESTRASAT.UUIDSAT,'') AS [UUID],");
                b.AppendLine("ISNULL(GMAESTRASAT.DESCUENTOSAT,0) AS [DESCUENTO] ,");
                b.AppendLine("ISNULL(GMAESTRASAT.TOTALSAT,0) AS [TOTAL FACTURA],");
                b.AppendLine("ISNULL(GMAESTRASAT.VERSIONSAT,'') AS [VERSION],");
                b.AppendLine("ISNULL(GMAESTRASAT.FORMADEPAGOSAT,'') AS [FORMADEPAGO]");
                b.AppendLine("INTO #TEMP_MAESTRASAT");
                b.AppendLine("FROM GMAESTRASAT");
                // ANIO and MES are interpolated as integers against the emission date. For
                // example, ANIO 2021 and MES 3 take all of March 2021. The single day is applied
                // only by the final SELECT.
                b.AppendLine($"WHERE (GMAESTRASAT.NUM_DOC > 0) AND YEAR(GMAESTRASAT.FECHAFACTURACIONSAT) = {ANIO} AND MONTH(GMAESTRASAT.FECHAFACTURACIONSAT) = {MES}");
                b.AppendLine("AND (ORIGENSAT IN ('CLIENTES','PROVEEDORES'))");
                // Together with the next two conditions, this keeps client and supplier vouchers
                // only, drops payment, credit and payroll types, requires a 36-character UUID and
                // skips cancelled ones. A NULL cancel flag counts as not cancelled.
                b.AppendLine("AND (GMAESTRASAT.TIPOCOMPROBANTESAT NOT IN ('PAGO','EGRESO', 'NOMINA'))");
                b.AppendLine("AND (LEN(GMAESTRASAT.UUIDSAT) = 36)");
                b.AppendLine("AND (ISNULL(GMAESTRASAT.CANCELADOSAT,0)=0);");


                //EXTRAEMOS LOS UUIDS QUE SON DE VERSION 3.3 11/11/2021
                b.AppendLine("SELECT UUID AS [UUID] INTO #TEMPUUIDSPAGOS FROM #TEMP_MAESTRASAT WHERE VERSION='3.3'");


                //EXTRAEMOS INFORMACION DE LOS PAGOS
                b.AppendLine("SELECT PAG.FECHAPAGOSAT AS [FECHA DE PAGO],");
                // Step three gathers the payments. For each version '3.3' UUID, the joins go from
                // the related-document table (matched on IDDOCUMENTOSAT) to its payment row. From
                // there they go back to GMAESTRASAT to take the payment voucher's own UUID, series
                // and folio. A voucher settled in three instalments yields three rows.
                b.AppendLine("GMAESTRASAT.UUIDSAT AS [UUID PAGO],");
                b.AppendLine("ISNULL(GMAESTRASAT.SERIESAT,'') AS [SERIEPAGO],");
                b.AppendLine("GMAESTRASAT.FOLIOSAT AS [FOLIOPAGO],");
                b.AppendLine("ISNULL(PAG.MONEDAPSAT,'') AS [MONEDAPAGO],");
                b.AppendLine("ISNULL(PAG.TIPOCAMBIOPSAT,1) AS [TIPO DE CAMBIO PAGO],");
                // A missing instalment number and a missing payment exchange rate both default to
                // 1. A missing payment amount defaults to 0.
                b.AppendLine("ISNULL(DOCREL.NUMPARCIALIDADSAT,1) AS [NUM. PARCIALIDAD],");
                b.AppendLine("CAST( ISNULL(PAG.MONTOSAT,0) AS DECIMAL(19,2)) AS [TOTAL DEL PAGO],");
                // The '' test runs before the cast because an empty string cannot be cast to
                // DECIMAL and would fail the batch. Empty values become 0, and NULLs become 0
                // through ISNULL.
                b.AppendLine("CASE WHEN DOCREL.IMPPAGADOSAT = '' THEN 0 ELSE CAST(ISNULL(DOCREL.IMPPAGADOSAT,0) AS DECIMAL(19,2)) END AS [IMPORTE PAGADO],");
                b.AppendLine("CASE WHEN DOCREL.IMPSALDOANTSAT = '' THEN 0 ELSE CAST( ISNULL(DOCREL.IMPSALDOANTSAT,0) AS DECIMAL(19,2)) END AS [SALDO ANTERIOR],");
                b.AppendLine("CASE WHEN DOCREL.IMPSALDOINSOLUTOSAT = '' THEN 0 ELSE CAST( ISNULL(DOCREL.IMPSALDOINSOLUTOSAT,0) AS DECIMAL(19,2)) END AS [SALDO ACTUAL],");
                b.AppendLine("DOCREL.IDDOCUMENTOSAT AS UUIDDOCTOREL");
                b.AppendLine("INTO #TEMP_PAGOSTODOS");
                b.AppendLine("FROM #TEMPUUIDSPAGOS TMP");
                // The resolved table names are inserted as plain text, so they must be valid table
                // identifiers in this database.
                b.AppendLine($"INNER JOIN {headertablename_DoctoRel} DOCREL ON TMP.UUID = DOCREL.IDDOCUMENTOSAT");
                b.AppendLine($"INNER JOIN {headertablename_Pago} PAG ON DOCREL.OPERACIONIDSAT = PAG.NUM_DOC");
                b.AppendLine("INNER JOIN GMAESTRASAT ON PAG.OPERACIONIDSAT = GMAESTRASAT.NUM_DOC;");


                //COESION
                b.AppendLine("SELECT * FROM #TEMP_MAESTRASAT LEFT JOIN #TEMP_PAGOSTODOS ON #TEMP_MAESTRASAT.UUID = #TEMP_PAGOSTODOS.UUIDDOCTOREL COLLATE DATABASE_DEFAULT ");
                // The LEFT JOIN above keeps vouchers that have no payments, with NULL payment
                // columns, and one voucher repeats once per payment row. Here only the day number
                // of the emission date is compared with DateDay. DateDay's month and year are not
                // used, since ANIO and MES already fixed them in step one.
                b.AppendLine($"WHERE DATEPART (day,[FECHA EMISION])  = {DateDay.Date.Day}; ");

                //ELIMINAMOS TABLAS TEMPORALES
                b.AppendLine("DROP TABLE #TEMPUUIDSPAGOS;");
                // The drops follow the final SELECT in the same batch, so the result set has been
                // produced before the temp tables go.
                b.AppendLine("DROP TABLE #TEMP_PAGOSTODOS;");
                b.AppendLine("DROP TABLE #TEMP_MAESTRASAT;");

                // The whole script runs as one command, which is what lets each statement see the
                // temp tables created by the earlier ones.
                DataTable dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(b.ToString(), this.ConnectionString, 0);

                return dt;
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }
        //***********************************************************************************
        //Método para el reporte de RecibosNomina 20/OCT/2020                              //
        //***********************************************************************************
        public DataTable GetRecibosNomina(DateTime FistDate, DateTime LastDate, DateTime DayDate)
        {
            System.Text.StringBuilder b = new System.Text.StringBuilder();
            // Two CLS_MAESTRA instances resolve the voucher-header table and the payroll-receipt
            // line table that the joins below need.
            var gCompSATENCHeader = new CLS_MAESTRA { ConnectionString = this.ConnectionString };

            string headertablename = gCompSATENCHeader.GetHeaderTableName("gComprobanteSATENC");

            var gCompSATtRecibosHeader = new CLS_MAESTRA { ConnectionString = this.ConnectionString };

            string headertablename_nomina = gCompSATtRecibosHeader.GetHeaderTableName("gRecibosSAT");

            try
            {
                // @QUERY, @CLAVECONCEPTO and @CONCEPTO drive the cursor loop that adds one column
                // per payroll concept.
                b.AppendLine("DECLARE @QUERY NVARCHAR(MAX)");
                b.AppendLine("DECLARE @CLAVECONCEPTO NVARCHAR(10) ");
                b.AppendLine("DECLARE @CONCEPTO NVARCHAR(100) ");
                b.AppendLine("DECLARE @IMPORTEEXENTO NUMERIC(18,2) ");
                b.AppendLine("DECLARE @DEDUCCIONIMPORTE NUMERIC(18,2) ");
                // Step one fills #RECIBOS_1 with one row per payroll line (perception, deduction
                // or other payment). Each row carries its voucher's header data, so header values
                // repeat across a receipt's lines.
                b.AppendLine("SELECT M.ORIGENSAT ");
                b.AppendLine(",M.SERIESAT ");
                b.AppendLine(",M.FOLIOSAT ");
                b.AppendLine(",M.RFCRECEPTORSAT ");
                b.AppendLine(",M.RAZONSOCIALRECEPTORSAT ");
                b.AppendLine(",M.SUBTOTALSAT AS PERCEPCIONES ");
                b.AppendLine(",M.DESCUENTOSAT AS DEDUCCIONES ");
                b.AppendLine(",M.TOTALSAT AS NETO ");
                b.AppendLine(",M.FECHAFACTURACIONSAT AS [FECHA FACTURACION] ");
                b.AppendLine(",M.MONEDASAT ");
                b.AppendLine(",M.TIPOCAMBIOSAT ");
                b.AppendLine(",R.VERSIONSAT ");
                b.AppendLine(",R.TIPONOMINASAT ");
                b.AppendLine(",R.SERIES_FOLIOSSAT ");
                b.AppendLine(",R.TIPOREGIMENSAT ");
                b.AppendLine(",R.TIPOMOVIMIENTOSAT ");
                b.AppendLine(",R.DEPARTAMENTOSAT ");
                b.AppendLine(",R.PUESTOSAT ");
                b.AppendLine(",R.NUMEMPLEADOSAT ");
                b.AppendLine(",R.PERIODICIDADPAGOSAT ");
                // The three pay dates are turned into text with style 105 (dd-mm-yyyy). The final
                // filter therefore has to convert FECHAPAGOSAT back with the same style.
                b.AppendLine(",CONVERT(NVARCHAR(15),R.FECHAPAGOSAT,105) AS FECHAPAGOSAT ");
                b.AppendLine(",CONVERT(NVARCHAR(15),R.FECHAINICIALPAGOSAT,105) AS FECHAINICIALPAGOSAT ");
                b.AppendLine(",CONVERT(NVARCHAR(15),R.FECHAFINALPAGOSAT,105) AS FECHAFINALPAGOSAT ");
                b.AppendLine(",ISNULL(R.NUMDIASPAGADOSSAT,0) AS NUMDIASPAGADOSSAT ");
                // The movement type picks the source columns. 'P' and 'D' read the
                // perception/deduction key and concept, 'O' reads the other-payment ones, and any
                // other value yields NULL.
                b.AppendLine(",(CASE R.TIPOMOVIMIENTOSAT ");
                b.AppendLine("WHEN 'P' THEN R.TIPOPERCEPCION_DEDUCCIONSAT ");
                b.AppendLine("WHEN 'D' THEN R.TIPOPERCEPCION_DEDUCCIONSAT ");
                b.AppendLine("WHEN 'O' THEN R.TIPOOTROPAGOSAT ");
                b.AppendLine("END) AS CLAVECONCEPTO ");
                b.AppendLine(",(CASE R.TIPOMOVIMIENTOSAT ");
                b.AppendLine("WHEN 'P' THEN R.CONCEPTOSAT ");
                b.AppendLine("WHEN 'D' THEN R.CONCEPTOSAT ");
                b.AppendLine("WHEN 'O' THEN R.OTROPAGOCONCEPTOSAT ");
                b.AppendLine("END) AS CONCEPTOSAT ");
                b.AppendLine(",ISNULL(R.IMPORTEGRAVADOSAT,0) AS IMPORTEGRAVADOSAT ");
                b.AppendLine(",(CASE R.TIPOMOVIMIENTOSAT ");
                // For 'O' lines, IMPORTEEXENTO holds the other-payment amount, so later steps
                // treat that amount like an exempt amount.
                b.AppendLine("WHEN 'P' THEN ISNULL(R.IMPORTEEXENTOSAT,0) ");
                b.AppendLine("WHEN 'D' THEN ISNULL(R.IMPORTEEXENTOSAT,0) ");
                b.AppendLine("WHEN 'O' THEN ISNULL(R.OTROPAGOIMPORTESAT,0) ");
                b.AppendLine("END) AS IMPORTEEXENTO ");
                b.AppendLine(",ISNULL(R.DEDUCCIONIMPORTESAT,0) AS DEDUCCIONIMPORTESAT ");
                b.AppendLine("INTO #RECIBOS_1 ");
                b.AppendLine("FROM GMAESTRASAT M ");
                // The chain runs from voucher to header row (by IDGMAESTRASAT), then to receipt
                // lines by both book id and voucher id. A voucher without receipt lines is
                // dropped.
                b.AppendLine($"INNER JOIN {headertablename} PF ON M.NUM_DOC = PF.IDGMAESTRASAT");
                b.AppendLine($"INNER JOIN {headertablename_nomina} R ON PF.CVE_BLOQ = R.COMPROBANTEBOOKIDSAT AND PF.NUM_DOC = R.COMPROBANTEIDSAT");
                b.AppendLine("WHERE(M.NUM_DOC > 0) ");
                // With no wildcard, LIKE here matches only the complete origin text.
                b.AppendLine("AND M.ORIGENSAT LIKE 'RECIBOS DE NÓMINA' ");
                // DATEADD/DATEDIFF from day 0 strips the time part, so the BETWEEN compares whole
                // days and includes LastDate itself. The dates are written as yyyyMMdd, which the
                // server reads the same under any date format setting.
                b.AppendLine($"AND DATEADD(DD,0,DATEDIFF(DD,0,R.FECHAPAGOSAT)) BETWEEN DATEADD(DD,0,DATEDIFF(DD,0,'{FistDate.ToString("yyyyMMdd")}')) AND DATEADD(DD,0,DATEDIFF(DD,0,'{LastDate.ToString("yyyyMMdd")}')) ");
                // Step two builds #RECIBOS_2. Grouping on every header column collapses the lines
                // back to one row per receipt, with no concept columns yet.
                b.AppendLine("SELECT ORIGENSAT, SERIESAT, FOLIOSAT, RFCRECEPTORSAT, RAZONSOCIALRECEPTORSAT, PERCEPCIONES, DEDUCCIONES, NETO, MONEDASAT, TIPOCAMBIOSAT, VERSIONSAT, TIPONOMINASAT, SERIES_FOLIOSSAT,");
                b.AppendLine("TIPOREGIMENSAT, DEPARTAMENTOSAT, PUESTOSAT, NUMEMPLEADOSAT, PERIODICIDADPAGOSAT, FECHAPAGOSAT, FECHAINICIALPAGOSAT, FECHAFINALPAGOSAT ");
                b.AppendLine("INTO #RECIBOS_2 ");
                b.AppendLine("FROM #RECIBOS_1");
                b.AppendLine(" GROUP BY ORIGENSAT, SERIESAT, FOLIOSAT, RFCRECEPTORSAT, RAZONSOCIALRECEPTORSAT, PERCEPCIONES, DEDUCCIONES, NETO, MONEDASAT, TIPOCAMBIOSAT, VERSIONSAT, TIPONOMINASAT, SERIES_FOLIOSSAT,");
                b.AppendLine("TIPOREGIMENSAT, DEPARTAMENTOSAT, PUESTOSAT, NUMEMPLEADOSAT, PERIODICIDADPAGOSAT, FECHAPAGOSAT, FECHAINICIALPAGOSAT, FECHAFINALPAGOSAT ");
                // The cursor walks each distinct key/concept pair found in #RECIBOS_1. Each pair
                // becomes a NUMERIC(18,2) column named "key-concept", which turns the lines into a
                // wide table. For example, key '001' with concept 'Sueldo' becomes the column
                // [001-Sueldo].
                b.AppendLine("DECLARE #CURSOR_1 CURSOR LOCAL ");
                b.AppendLine("FOR SELECT CLAVECONCEPTO, CONCEPTOSAT ");
                b.AppendLine("FROM #RECIBOS_1");
                b.AppendLine("GROUP BY CLAVECONCEPTO, CONCEPTOSAT");
                b.AppendLine("OPEN #CURSOR_1 ");
                b.AppendLine("FETCH #CURSOR_1 INTO @CLAVECONCEPTO, @CONCEPTO ");
                b.AppendLine("WHILE @@FETCH_STATUS=0 BEGIN");
                // QUOTENAME brackets the combined name so spaces or symbols in a concept can
                // appear in the column name. The ALTER runs through sp_executesql because a column
                // name cannot come from a variable in static SQL.
                b.AppendLine("SET @QUERY = N'ALTER TABLE #RECIBOS_2 ADD '+QUOTENAME(@CLAVECONCEPTO+'-'+@CONCEPTO)+' NUMERIC(18,2)' ");
                b.AppendLine("EXEC SP_EXECUTESQL @QUERY");
                // The second dynamic statement first sets the new column to 0 on every receipt. It
                // then overwrites the value from the matching lines, so receipts without this
                // concept show 0 instead of NULL.
                b.AppendLine("SET @QUERY = N'UPDATE #RECIBOS_2 SET '+QUOTENAME(@CLAVECONCEPTO+'-'+@CONCEPTO)+' = 0 ");
                b.AppendLine("UPDATE R2 ");
                b.AppendLine("SET '+QUOTENAME(@CLAVECONCEPTO+'-'+@CONCEPTO)+' = ISNULL(R1.IMPORTECONCEPTO,0) ");
                // A line's amount is taxed plus exempt plus deduction. For example, 100 taxed, 20
                // exempt and 0 deduction gives 120 in that concept's column. Lines are matched to
                // receipts by SERIES_FOLIOSSAT.
                b.AppendLine("FROM #RECIBOS_2 R2 INNER JOIN (SELECT CLAVECONCEPTO, CONCEPTOSAT, SERIES_FOLIOSSAT, (IMPORTEGRAVADOSAT+IMPORTEEXENTOSAT+DEDUCCIONIMPORTESAT) AS IMPORTECONCEPTO ");
                b.AppendLine("FROM #RECIBOS_1 ");
                // The quotes are tripled so the key and concept appear as quoted literals inside
                // the dynamic SQL. Quotes inside the key and concept are doubled so they stay
                // part of the literal.
                b.AppendLine("WHERE CLAVECONCEPTO='''+REPLACE(@CLAVECONCEPTO,'''','''''')+''' AND  CONCEPTOSAT='''+REPLACE(@CONCEPTO,'''','''''')+''') R1 ");
                b.AppendLine("ON R2.SERIES_FOLIOSSAT = R1.SERIES_FOLIOSSAT' ");
                b.AppendLine("EXEC SP_EXECUTESQL @QUERY ");
                // The next fetch sits at the end of the loop body, so the loop stops once
                // @@FETCH_STATUS is no longer 0. A LOCAL cursor is released when the batch ends.
                b.AppendLine("FETCH #CURSOR_1 INTO @CLAVECONCEPTO, @CONCEPTO END ");

                b.AppendLine("SELECT * FROM #RECIBOS_2 ");
                // Only receipts whose parsed pay date equals DayDate are returned, ordered by
                // receiver RFC. The concept columns still come from the whole FistDate to LastDate
                // range. For example, a range of 1 to 31 March with DayDate 15 March returns only
                // 15 March receipts, and concepts paid only on other days show as 0.
                b.AppendLine($"WHERE DATEPART (day,CONVERT (datetime, FECHAPAGOSAT, 105))  = {DayDate.Date.Day}  " +
                    $"AND DATEPART (MONTH, CONVERT (datetime, FECHAPAGOSAT, 105)) = {DayDate.Date.Month} " +
                    $"AND DATEPART(YEAR,CONVERT (datetime, FECHAPAGOSAT, 105)) ={DayDate.Date.Year} ORDER BY RFCRECEPTORSAT");

                b.AppendLine("DROP TABLE #RECIBOS_1;");
                b.AppendLine("DROP TABLE #RECIBOS_2;");


                // The batch runs as one command so the temp tables and the cursor persist across
                // its statements.
                DataTable dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(b.ToString(), this.ConnectionString, 0);

                return dt;
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }


        /// <summary>
        /// Runs the paged payroll export procedure for a date range and returns its first result
        /// set.
        /// </summary>
        public DataTable GetNomiExcelPaginado(DateTime Fecha_inicial, DateTime fecha_final, int Numero_pagina, int TamañoPagina, int Count) {
            DataTable dt;
            try
            {
                using (SqlConnection con = new SqlConnection(this.ConnectionString))
                {
                    SqlCommand cmd = new SqlCommand("usp_RPT_AUDITANET_NOMIEXCEL_PAGINADO", con);
                    DataSet ds = new DataSet();
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;
                    // The timeout is in seconds.
                    cmd.CommandTimeout = 999;
                    con.Open();
                    cmd.Parameters.Clear();
                    cmd.CommandType = CommandType.StoredProcedure;
                    // Both dates go as text in month-day-year order. The '-' in the format is a
                    // literal, so the text does not depend on the current culture.
                    cmd.Parameters.AddWithValue("@FECHA_I", Fecha_inicial.ToString("MM-dd-yyyy"));
                    cmd.Parameters.AddWithValue("@FECHA_F", fecha_final.ToString("MM-dd-yyyy"));
                    // The page number, page size and count are passed unchanged. How they are used
                    // is up to the procedure.
                    cmd.Parameters.AddWithValue("@pag", Numero_pagina);
                    cmd.Parameters.AddWithValue("@tampag", TamañoPagina);
                    cmd.Parameters.AddWithValue("@count", Count);
                    SqlDataAdapter adp = new SqlDataAdapter(cmd);
                    adp.Fill(ds);
                    // The connection is closed here on success. If Fill throws, the using block
                    // disposes it before the catch rethrows.
                    con.Close();
                    // Returns the first result set, or null when the procedure returns none.
                    if (ds != null && ds.Tables.Count > 0)
                    {
                        dt = ds.Tables[0];
                    }
                    else
                    {
                        dt = null;
                    }
                }
            }
            catch (Exception ex)
            {
                throw new System.Exception(ex.Message);
            }

            return dt;

        }

        // Metodo adaptado para la consulta de comprobantes con origen NOMINA del reporte completo SAT(Comprobantes Emitidos)
        public DataTable GetEncabezadoComprobantesSAT(DateTime Fecha_inicial, DateTime fecha_final, string origen, string TDocumento, string RFCEmisor, string RFCReceptor)
        {
            DataTable dt;
            try
            {
                using (SqlConnection con = new SqlConnection(this.ConnectionString))
                {
                    // Runs the header procedure with a date range and four text filters and
                    // returns its first result set.
                    SqlCommand cmd = new SqlCommand("SP_ENCABEZADO_COMPROBANTES_SAT", con);
                    DataSet ds = new DataSet();
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;
                    cmd.CommandTimeout = 99999;
                    con.Open();
                    cmd.Parameters.Clear();
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@FECHA_I", Fecha_inicial.ToString("MM-dd-yyyy"));
                    cmd.Parameters.AddWithValue("@FECHA_F", fecha_final.ToString("MM-dd-yyyy"));
                    // The filters are passed as given. A null string leaves the parameter's Value
                    // null, and ADO.NET then sends it as if it were not supplied.
                    cmd.Parameters.AddWithValue("@ORIGEN", origen);
                    cmd.Parameters.AddWithValue("@TDocumento", TDocumento);
                    cmd.Parameters.AddWithValue("@RFCEmisor", RFCEmisor);
                    cmd.Parameters.AddWithValue("@RFCReceptor", RFCReceptor);
                    SqlDataAdapter adp = new SqlDataAdapter(cmd);
                    adp.Fill(ds);
                    con.Close();
                    // Returns the first result set, or null when the procedure returns none.
                    if (ds != null && ds.Tables.Count > 0)
                    {
                        dt = ds.Tables[0];
                    }
                    else
                    {
                        dt = null;
                    }
                }
            }
            catch (Exception ex)
            {
                throw new System.Exception(ex.Message);
            }

            return dt;

        }


        // Metodo adaptado para la consulta de comprobantes con origen NOMINA del reporte completo SAT(Comprobantes Emitidos)
        public DataTable GetDetalleComprobantesSAT(DateTime Fecha_inicial, DateTime fecha_final, string origen, string TDocumento, string RFCEmisor, string RFCReceptor)
        {
            DataTable dt;
            try
            {
                using (SqlConnection con = new SqlConnection(this.ConnectionString))
                {
                    // Takes the same parameters, in the same formats, as
                    // GetEncabezadoComprobantesSAT, but calls the detail procedure.
                    SqlCommand cmd = new SqlCommand("SP_DETALLE_COMPROBANTES_SAT", con);
                    DataSet ds = new DataSet();
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;
                    cmd.CommandTimeout = 99999;
                    con.Open();
                    cmd.Parameters.Clear();
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@FECHA_I", Fecha_inicial.ToString("MM-dd-yyyy"));
                    cmd.Parameters.AddWithValue("@FECHA_F", fecha_final.ToString("MM-dd-yyyy"));
                    // As in the header method, a null filter string is sent as an unsupplied
                    // parameter.
                    cmd.Parameters.AddWithValue("@ORIGEN", origen);
                    cmd.Parameters.AddWithValue("@TDocumento", TDocumento);
                    cmd.Parameters.AddWithValue("@RFCEmisor", RFCEmisor);
                    cmd.Parameters.AddWithValue("@RFCReceptor", RFCReceptor);
                    SqlDataAdapter adp = new SqlDataAdapter(cmd);
                    adp.Fill(ds);
                    con.Close();
                    // Returns the first result set, or null when the procedure returns none.
                    if (ds != null && ds.Tables.Count > 0)
                    {
                        dt = ds.Tables[0];
                    }
                    else
                    {
                        dt = null;
                    }
                }
            }
            catch (Exception ex)
            {
                throw new System.Exception(ex.Message);
            }

            return dt;

        }


        /// <summary>
        /// Loads one voucher by its document number from the table that BookName resolves to.
        /// </summary>
        public override CLS_gMaestraInfo GetEntityObjects(int Id)
        {
            try
            {
                LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_gMaestraInfo result = new LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_gMaestraInfo();
                CLS_MAESTRA headerof = new CLS_MAESTRA { ConnectionString = this.ConnectionString };
                // The call also stores the resolved name in HeaderTableName, where it stays after
                // this method returns.
                this.HeaderTableName = headerof.GetHeaderTableName(this.BookName);
                // If no table name resolves, nothing is queried and the method returns null.
                if (!string.IsNullOrEmpty(this.HeaderTableName))
                {
                    // The NUM_DOC > 0 condition means an Id of zero or less never matches, so
                    // those calls return null.
                    string SQL = string.Format("SELECT * FROM {0} WHERE (NUM_DOC > 0) AND (NUM_DOC = {1}) ", this.HeaderTableName, Id);
                    DataTable dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SQL, this.ConnectionString, 0);
                    // Only the first row is mapped, using a fresh CLS_gMaestraSATFieldNames map.
                    // When there are no rows, control falls through to the null return.
                    if (dt != null && dt.Rows.Count > 0)
                        return (LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_gMaestraInfo)base.GetEntityObjects(dt.Rows[0], (CLS_gMaestraInfo.FieldNames)new CLS_gMaestraSATFieldNames());
                }
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
            return (CLS_gMaestraInfo)null;
        }

        public CLS_gMaestraInfo GetEntityObjectsByUUID(string UUID, string conn)
        {
            try
            {
                // The lookup is delegated to the base class with the SAT field map. A null from
                // the base also leads to the null return below.
                var obj = base.GetEntityObjectsByUUID(UUID, (CLS_gMaestraInfo.FieldNames)new CLS_gMaestraSATFieldNames());
                if (obj != null)
                    return obj;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            return null;

        }

        /// <summary>
        /// Resolves the header table, then loads one page of vouchers through a stored procedure
        /// and maps every returned row to an entity.
        /// </summary>
        public List<CLS_gMaestraInfo> GetEntityObjectsbyMesAñoNewSP(string Mes, int Anio, bool IncludeXML, string USUARIO, DateTime pFrom, DateTime pTo, bool pPorFechas, int pPagina, int pRows, string Origen, List<int> AgrupacionIdList, bool IsCancelledVisible, ref LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack BackgroundCallBack, string pRFCReceptor, string pRFCEmisor, string pUUID)
        {
            try
            {
                var gMaestraSATHeader = new CLS_MAESTRA { ConnectionString = this.ConnectionString };
                this.HeaderTableName = gMaestraSATHeader.GetHeaderTableName(this.BookName);
                if (!string.IsNullOrWhiteSpace(this.HeaderTableName))
                {
                    #region TypeList
                    DataTable tableOrigen = new DataTable();
                    tableOrigen.Columns.Add("origen");
                    // Origen is split on commas, blank pieces are skipped and single quotes are
                    // stripped. For example, "'CLIENTES','PROVEEDORES'" gives two rows, CLIENTES
                    // and PROVEEDORES. A null Origen throws here, and the catch below rewraps it.
                    var lstOrigen = Origen.Split(',');
                    foreach (var origen in lstOrigen)
                    {
                        if (!string.IsNullOrWhiteSpace(origen))
                        {
                            DataRow dr = tableOrigen.NewRow();
                            dr["origen"] = origen.Replace("'", "");
                            tableOrigen.Rows.Add(dr);
                        }
                    }

                    DataTable tableOrigenAgrupacion = new DataTable();
                    tableOrigenAgrupacion.Columns.Add("AGRUPACIONIDSAT");

                    // Each id in the list becomes a row, duplicates included, since an int's text
                    // is never blank. A null list throws.
                    foreach (var id in AgrupacionIdList)
                    {
                        if (!string.IsNullOrWhiteSpace(id.ToString()))
                        {
                            DataRow dr = tableOrigenAgrupacion.NewRow();
                            dr["AGRUPACIONIDSAT"] = id;
                            tableOrigenAgrupacion.Rows.Add(dr);
                        }
                    }
                    #endregion
                    // The parameter names map to values, and the booleans are sent as 1 or 0.
                    var P = new Hashtable();
                    P.Add("@ANIO", Anio);
                    P.Add("@MES", Mes);
                    P.Add("@INCLUDEXML", IncludeXML ? 1 : 0);
                    P.Add("@USUARIO", USUARIO);
                    P.Add("@pFrom", pFrom);
                    P.Add("@pTo", pTo);
                    P.Add("@pPorFechas", pPorFechas ? 1 : 0);
                    P.Add("@pPagina", pPagina);
                    P.Add("@pRows", pRows);
                    // The two DataTables are passed as the values of @pOrigen and @pAgrupacionId.
                    P.Add("@pOrigen", tableOrigen);
                    P.Add("@pAgrupacionId", tableOrigenAgrupacion);
                    P.Add("@pINCLUDECancelled", IsCancelledVisible ? 1 : 0);
                    P.Add("@pRFCCliente", pRFCReceptor);
                    P.Add("@pRFCProveedor", pRFCEmisor);
                    P.Add("@pUUID", pUUID);

                    // This call uses CONFIG.SystemConnectionString, not this.ConnectionString,
                    // even though the table name above was resolved on this object's connection.
                    var dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.GetTableFromStoredProcedure("usp_RPT_AUDITANET_GET_COMPROBANTES_mlopez_3", P, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, 900);
                    // Every row is mapped with the FieldName map, keeping the procedure's row
                    // order.
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        var L = new List<CLS_gMaestraInfo>();
                        foreach (DataRow row in dt.Rows)
                            L.Add((CLS_gMaestraInfo)base.GetEntityObjects(row, (CLS_gMaestraInfo.FieldNames)this.FieldName));
                        return L;
                    }

                }
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
            // No resolved table name and no rows both end here, so callers get an empty list,
            // never null.
            return new List<CLS_gMaestraInfo>();
        }


        /// <summary>
        /// Reporte de comprobantes autotimbrados
        /// </summary>
        /// <returns></returns>
        public DataTable GetDTComprobantesAutotimbrados()
        {
            try
            {
                // Selects every voucher whose emitter RFC equals its receiver RFC, across all
                // dates and including cancelled ones, oldest first. The NUM_DOC > 0 condition
                // excludes non-positive document numbers, as the other queries do.
                var sql = "SELECT RFCEMISORSAT, RAZONSOCIALEMISORSAT, RAZONSOCIALRECEPTORSAT, " +
                          "UUIDSAT, FECHAFACTURACIONSAT, SUBTOTALSAT, IVASAT, TOTALSAT,MONEDASAT, " +
                          "TIPOCAMBIOSAT, VERSIONSAT, CANCELADOSAT FROM GMAESTRASAT " +
                          "WHERE RFCEMISORSAT = RFCRECEPTORSAT AND NUM_DOC > 0 ORDER BY FECHAFACTURACIONSAT"; 
                DataTable dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sql,this.ConnectionString);
                return dt;
            }
            catch (System.Exception ex)
            {
                // Unlike the other methods, this one prefixes the method name to the rethrown
                // message.
                throw new Exception("GetDTComprobantesAutotimbrados: " + ex.Message);
            }
        }

    }
}
