/*
 * Builds a payroll receipt report that combines the data of several projects for the same company.
 * GetNominaSATFhaPago reads a multi-company XML config and keeps the rows whose RFC matches the
 * current company and whose year fits the requested range. For each kept row it selects that
 * project, asks getQuery for a per-project query and joins all of them with UNION. It then
 * reselects the starting project and passes the combined text to ExecQueryPagoSAT, which wraps it
 * in one T-SQL batch that turns every concept into its own column and returns a DataTable. The
 * project saved in ProyectIdConcentrador is restored on both the normal and the failing path, so
 * the active project after the call is the one before it.
 */
#region using directives
using System;
using System.Data;
using System.IO;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraPrinting;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
#endregion
using DevExpress.XtraRichEdit.Model;
namespace AuditaNET.Forms.Talvatec
{
   public partial class xANC740010 : eBookGeneralRibbonForm
   {
        /// <summary>
        /// Returns null, not an empty table, when the two dates fall in different years. endFed is
        /// handed unchanged to getQuery for every project.
        /// </summary>
        private DataTable GetNominaSATFhaPago(DateTime fecha_inicial, DateTime fecha_final,string endFed,string fhaPago)
        {
            try
            {
                // The current project is saved before anything else in the try because the catch
                // block restores it from this field.
                ProyectIdConcentrador = GLOBAL.CONFIG.ProjectCode;

                // The start year drives both the config-row filter and the next-year value
                // computed inside the loop.
                int a = fecha_inicial.Year;

                // Example: 2023-12-01 to 2024-01-15 shows the message and returns null before any
                // config file or database is touched.
                if(fecha_inicial.Year != fecha_final.Year)
                    {
                    MessageBox.Show("Solo se puede Consultar el mismo Año");
                    return null;
                    }
                
                DataSet ConfigXMLDataSet = new DataSet("miDataSet");
                // Environment.CurrentDirectory is the process working directory, which need not be
                // the folder of the executable.
                string filePath = Path.Combine(Environment.CurrentDirectory, "MultiEmpresaConfigHUB.xml");
                if (File.Exists(filePath))
                    ConfigXMLDataSet.ReadXml(filePath);
                else
                    MessageBox.Show("No se encotro el XML config");

                // The rows are filtered and read from this copy, not from the DataSet's own table.
                DataTable ProyectosReporte = ConfigXMLDataSet.Tables[0].Copy();
               
                string unions = "";
                // This company info belongs to the project active at entry, and its RFC selects
                // which config rows form the report.
                CompanyBALConcentrado = new CLS_CompaniaBAL();
                CompanyInfoConcentrado = CompanyBALConcentrado.GetCompaniaInfo();
                // The filter expects the config table to have RFC, ProjectId and Anio columns.
                // Only rows whose RFC equals the entry company's RFC are visited.
                DataRow[] filasFiltradas = ProyectosReporte.Select("RFC ='" + CompanyInfoConcentrado.Rfc + "'");
                foreach (DataRow row in filasFiltradas)
                {
                    
                    string ProyectReporte =  row["ProjectId"].ToString();
                    string AñoConfig = row["Anio"].ToString();
                    // A row is used when Anio is "FULL", the start year or the year after it.
                    // Example: a = 2023 accepts "FULL", "2023" and "2024" and skips "2022".
                    int f = a + 1;
                    // Reset on every row so one project's semester code does not carry over to the
                    // next.
                    int TipoSemestreReporteNomina = 0;
                    if ((AñoConfig == "FULL") || (AñoConfig == a.ToString()) || (AñoConfig == f.ToString()))
                    {
                        // The project name and company data below are read after this call, so
                        // they depend on it having switched to ProyectReporte.
                        VerifySelectProject(ProyectReporte);
                        // The ProjectName checks below give 1 for "ENE-JUN", 2 for "JUL-DIC" and 3
                        // otherwise. A name that contains both strings gets 2 because that check
                        // runs last.
                        TipoSemestreReporteNomina = 3; // Full por default

                        if (GLOBAL.CONFIG.ProjectName.Contains("ENE-JUN"))
                            TipoSemestreReporteNomina = 1;
                        if (GLOBAL.CONFIG.ProjectName.Contains("JUL-DIC"))
                            TipoSemestreReporteNomina = 2;

                        // This BAL and its company info are created after the switch, so getQuery
                        // receives the selected project's company rather than the entry company.
                        CLS_CompaniaBAL CompanyBALReporte = new CLS_CompaniaBAL();
                        CLS_CompaniaInfo CompanyInfoReporte = CompanyBALReporte.GetCompaniaInfo();
                        // Both dates go to getQuery as yyyy-MM-dd text, together with the semester
                        // code and endFed.
                        string query1 = getQuery(fecha_inicial.ToString("yyyy-MM-dd"), fecha_final.ToString("yyyy-MM-dd"), CompanyInfoReporte, TipoSemestreReporteNomina, endFed);
                        //// AQUI SE CONCATENA EL UNION DE LOS RESULTADOS ////
                        if (!string.IsNullOrEmpty(unions))
                        {
                            // Example with three matching projects: q1 UNION q2 UNION q3. UNION
                            // rather than UNION ALL removes rows that are identical across the
                            // per-project queries.
                            unions = unions + " UNION " + Environment.NewLine + " " + query1 + " " + Environment.NewLine + " ";
                        }
                        else
                        {
                            // The first matching query starts the text, so the combined string
                            // never begins with UNION.
                            unions = query1;
                        }
                    }
                }

                // The entry project is reselected before the batch runs. ExecQueryPagoSAT reads
                // GLOBAL.CONFIG.SystemConnectionString, so this step decides which connection
                // executes the combined query.
                VerifySelectProject(ProyectIdConcentrador);
                return ExecQueryPagoSAT(unions);

            }
            catch (Exception ex)
            {
                // The project is restored here as well, so a failure part-way through the loop
                // does not leave another project selected.
                VerifySelectProject(ProyectIdConcentrador);
                // The rethrown exception carries only the message text, prefixed with the method
                // name.
                throw new Exception("GetNominaSATFhaPago: " + ex.Message);
            }

        }

        /// <summary>
        /// Runs the unioned receipt query as a single dynamic T-SQL batch that pivots each concept
        /// into its own column. #RECIBOS_1, #RECIBOS_2 and #TOTALDEDUCCIONE_PERCEPCIONES are
        /// session temporary tables created with SELECT INTO, so each run works on its own copies
        /// and they are released with the session.
        /// </summary>
        private DataTable ExecQueryPagoSAT(string Query)
        {
            try
            {
                // The whole script is built as one string and sent in one call. Because of this,
                // the variables and the temp tables survive across all the statements and are
                // visible inside the EXEC at the end.
                string SQL_CP = " DECLARE @QUERY NVARCHAR(MAX)" + Environment.NewLine;
                SQL_CP = SQL_CP + " DECLARE @QUERY2 NVARCHAR(MAX)" + Environment.NewLine;
                SQL_CP = SQL_CP + " DECLARE @CLAVECONCEPTO NVARCHAR(10)" + Environment.NewLine;
                SQL_CP = SQL_CP + " DECLARE @CONCEPTO NVARCHAR(100)" + Environment.NewLine;
                SQL_CP = SQL_CP + " DECLARE @TIPOMOVIMIENTO NVARCHAR(100)" + Environment.NewLine;
                SQL_CP = SQL_CP + " DECLARE @IMPORTEGRAVADO NUMERIC(18,2)" + Environment.NewLine;
                SQL_CP = SQL_CP + " DECLARE @IMPORTEEXENTO NUMERIC(18,2)" + Environment.NewLine;
                SQL_CP = SQL_CP + " DECLARE @DEDUCCIONIMPORTE NUMERIC(18,2)" + Environment.NewLine;
                SQL_CP = SQL_CP + " DECLARE @PERCEPCIONES NVARCHAR(MAX)" + Environment.NewLine;
                SQL_CP = SQL_CP + " DECLARE @DEDUCCIONES NVARCHAR(MAX)" + Environment.NewLine;
                SQL_CP = SQL_CP + " DECLARE @T_PERCEPCIONES NVARCHAR(MAX)" + Environment.NewLine;
                SQL_CP = SQL_CP + " DECLARE @T_DEDUCCIONES NVARCHAR(MAX)" + Environment.NewLine;
                SQL_CP = SQL_CP + " DECLARE @CLAVESAT NVARCHAR(20)" + Environment.NewLine;
                SQL_CP = SQL_CP + " DECLARE @PART2 NVARCHAR(MAX)" + Environment.NewLine;
                SQL_CP = SQL_CP + " DECLARE @COLUMNAS NVARCHAR(MAX)" + Environment.NewLine;
                // The text variables are set to '' before they are appended to, because in T-SQL
                // concatenating onto NULL yields NULL under default settings.
                SQL_CP = SQL_CP + " SET @COLUMNAS = ''" + Environment.NewLine;
                SQL_CP = SQL_CP + " SET @PART2 = ''" + Environment.NewLine;
                SQL_CP = SQL_CP + " SET @PERCEPCIONES=''" + Environment.NewLine;
                SQL_CP = SQL_CP + " SET @DEDUCCIONES=''" + Environment.NewLine;
                SQL_CP = SQL_CP + " SET @T_DEDUCCIONES=''" + Environment.NewLine;
                SQL_CP = SQL_CP + " DECLARE @DESCRIPCION NVARCHAR(100)" + Environment.NewLine;
                SQL_CP = SQL_CP + " SET @DESCRIPCION=''" + Environment.NewLine;
                SQL_CP = SQL_CP + " SET @QUERY=''" + Environment.NewLine;
                SQL_CP = SQL_CP + " SET @QUERY2=''" + Environment.NewLine;

                // The combined union becomes the derived table x, and all its rows are stored in
                // #RECIBOS_1. Later steps read CLAVECONCEPTO, CONCEPTOSAT, DESCRIPCION,
                // TIPOMOVIMIENTOSAT, the three amount columns and UUIDSAT from it.
                SQL_CP = SQL_CP + " SELECT x.*" + Environment.NewLine;
                SQL_CP = SQL_CP + " INTO #RECIBOS_1" + Environment.NewLine;
                SQL_CP = SQL_CP + " FROM" + Environment.NewLine;
                SQL_CP = SQL_CP + "   ("+ Query +" " + Environment.NewLine;
                SQL_CP = SQL_CP + "     )x" + Environment.NewLine;
                SQL_CP = SQL_CP + " " + Environment.NewLine;

                SQL_CP = SQL_CP + " " + Environment.NewLine;
                SQL_CP = SQL_CP + " " + Environment.NewLine;
                SQL_CP = SQL_CP + " " + Environment.NewLine;
                // DISTINCT over the receipt-level columns alone collapses a receipt's many concept
                // lines into one row per distinct set of header values. #RECIBOS_2 is the left
                // side of the final join.
                SQL_CP = SQL_CP + " SELECT distinct Estatus ,FECHACANCELACIONSAT,Compl,VERSIONSAT,ORIGENSAT,TIPONOMINA,UUIDSAT,SERIESAT,FOLIOSAT,FECHAFACTURACION,FECHAINICIALPAGOSAT,FECHAFINALPAGOSAT,FECHAPAGOSAT,FECHATIMBRADO,RFCPatronOrigenSAT,RFCEMISORSAT,RAZONSOCIALEMISORSAT,LUGAREXPEDICIONSAT,FORMADEPAGOSAT,METODODEPAGOSAT,MONEDASAT,TIPOREGIMENSAT,SUBRFCLABORASAT,REGISTROPATRONALSAT,ClaveEntFedSAT,NumEmpleadoSAT,RazonSocialSAT,RFCRECEPTORSAT,NumSeguridadSocialSAT,CURPSAT,PERIODICIDADPAGOSAT,NUMDIASPAGADOSSAT,DEPARTAMENTOSAT,PUESTOSAT,SalarioBaseCotAporSAT,SalarioDiarioIntegradoSAT,FechaInicioRelLaboral,AntiguedadSAT,TipoContratoSAT,Tipo_Contrato_Descripción,SindicalizadoSAT,TipoJornadaSAT,Tipo_Jornada_Descripcion,BancoSAT,PERCEPCIONES,DEDUCCIONES,NETO,TIPOCAMBIOSAT,SERIES_FOLIOSSAT,RIESGOPUESTOSAT,RIESGOPUESTOSAT_DESCRIPCION" + Environment.NewLine;
                SQL_CP = SQL_CP + " INTO #RECIBOS_2" + Environment.NewLine;
                SQL_CP = SQL_CP + " FROM #RECIBOS_1" + Environment.NewLine;

                SQL_CP = SQL_CP + " --//LOOP PARA AGREGAR COLUMNAS POR CADA CONCEPTO A TABLA TEMPORAL DIVIDIDOS POR TIPO DE MOVIMIENTOS" + Environment.NewLine;
                // Collects one pivot column per distinct concept, split into earnings (P) and
                // deductions (D). Concept text has its quotes and ] doubled before it is pasted
                // into the SQL.
                SQL_CP = SQL_CP + " DECLARE #CURSOR_1 CURSOR LOCAL " + Environment.NewLine;
                // Each distinct combination of concept key, concept name, SAT key and movement
                // type yields at most one pivot column.
                SQL_CP = SQL_CP + " FOR SELECT DISTINCT CLAVECONCEPTO, CONCEPTOSAT ,CLAVESAT,TIPOMOVIMIENTOSAT" + Environment.NewLine;
                SQL_CP = SQL_CP + "     FROM #RECIBOS_1  WHERE TIPOMOVIMIENTOSAT IN('P' ,'D')" + Environment.NewLine;
                SQL_CP = SQL_CP + " OPEN #CURSOR_1 " + Environment.NewLine;
                SQL_CP = SQL_CP + " FETCH #CURSOR_1 INTO @CLAVECONCEPTO, @CONCEPTO,@CLAVESAT,@TIPOMOVIMIENTO" + Environment.NewLine;
                SQL_CP = SQL_CP + " WHILE @@FETCH_STATUS=0" + Environment.NewLine;
                SQL_CP = SQL_CP + " BEGIN" + Environment.NewLine;
                // Rows with an empty or NULL concept key or name are skipped and get no column.
                SQL_CP = SQL_CP + "     IF (ISNULL(@CLAVECONCEPTO,'')<>'' AND ISNULL(@CONCEPTO,'')<>'')" + Environment.NewLine;
                SQL_CP = SQL_CP + " \tbegin" + Environment.NewLine;
                SQL_CP = SQL_CP + " \tIF (@TIPOMOVIMIENTO='P')" + Environment.NewLine;
                SQL_CP = SQL_CP + " \tBEGIN" + Environment.NewLine;
                // Each earning column sums gravado + exento + deducción amounts for lines matching
                // both key and name. Example: key 001, name Sueldo, SAT key 001 gives
                // [C|P|_001-Sueldo_(001)]. Every fragment starts with CHAR(13) and a comma so it
                // can be appended after the fixed column list.
                SQL_CP = SQL_CP + "         SET @PERCEPCIONES = @PERCEPCIONES + CHAR(13) + N',SUM(CASE WHEN R1.CLAVECONCEPTO = '''+REPLACE(@CLAVECONCEPTO,'''','''''')+''' AND R1.CONCEPTOSAT = '''+REPLACE(@CONCEPTO,'''','''''')+''' THEN (R1.IMPORTEGRAVADOSAT+R1.IMPORTEEXENTOSAT+R1.DEDUCCIONIMPORTESAT) ELSE 0 END) AS [C|' +@TIPOMOVIMIENTO+'|_'+REPLACE(ISNULL(@CLAVESAT,''),']',']]')+'-'+REPLACE(@CONCEPTO,']',']]')+'_('+REPLACE(@CLAVECONCEPTO,']',']]')+')]'" + Environment.NewLine;
                SQL_CP = SQL_CP + " \tEND" + Environment.NewLine;
                SQL_CP = SQL_CP + " \tIF(@TIPOMOVIMIENTO='D')" + Environment.NewLine;
                SQL_CP = SQL_CP + " \tBEGIN" + Environment.NewLine;
                // Deductions go into a separate variable, so in the final SELECT every deduction
                // column follows all earning columns, whatever order the cursor returns.
                SQL_CP = SQL_CP + " \t\tSET @DEDUCCIONES = @DEDUCCIONES + CHAR(13) + N',SUM(CASE WHEN R1.CLAVECONCEPTO = '''+REPLACE(@CLAVECONCEPTO,'''','''''')+''' AND R1.CONCEPTOSAT = '''+REPLACE(@CONCEPTO,'''','''''')+''' THEN (R1.IMPORTEGRAVADOSAT+R1.IMPORTEEXENTOSAT+R1.DEDUCCIONIMPORTESAT) ELSE 0 END) AS [C|' +@TIPOMOVIMIENTO+'|_'+REPLACE(ISNULL(@CLAVESAT,''),']',']]')+'-'+REPLACE(@CONCEPTO,']',']]')+'_('+REPLACE(@CLAVECONCEPTO,']',']]')+')]'" + Environment.NewLine;
                SQL_CP = SQL_CP + " \tEND" + Environment.NewLine;
                SQL_CP = SQL_CP + " \tend" + Environment.NewLine;
                SQL_CP = SQL_CP + "     FETCH #CURSOR_1 INTO @CLAVECONCEPTO, @CONCEPTO ,@CLAVESAT,@TIPOMOVIMIENTO" + Environment.NewLine;
                SQL_CP = SQL_CP + " END " + Environment.NewLine;
                SQL_CP = SQL_CP + " " + Environment.NewLine;

                SQL_CP = SQL_CP + " ---- //LOOP PARA AGREGAR COLUMNAS DE TOTALES DE PERCEPCIONES Y DEDUCCIONES " + Environment.NewLine;
                SQL_CP = SQL_CP + " DECLARE #CURSOR_2 CURSOR LOCAL " + Environment.NewLine;
                // The total columns are grouped by key and DESCRIPCION, not by concept name and
                // SAT key, so several concept names that share a key feed one total.
                SQL_CP = SQL_CP + " FOR SELECT DISTINCT claveConcepto ,DESCRIPCION AS 'CONCEPTO',TIPOMOVIMIENTOSAT" + Environment.NewLine;
                SQL_CP = SQL_CP + "     FROM #RECIBOS_1  WHERE TIPOMOVIMIENTOSAT IN('P' ,'D') --And uuidsat = '1cd15a8f-d083-4af7-9b26-edee4f0363fd'" + Environment.NewLine;
                // TIPOMOVIMIENTOSAT DESC puts every P column before every D column, each sorted by
                // concept key.
                SQL_CP = SQL_CP + " \tORDER BY TIPOMOVIMIENTOSAT DESC,claveConcepto" + Environment.NewLine;
                SQL_CP = SQL_CP + " OPEN #CURSOR_2 " + Environment.NewLine;
                SQL_CP = SQL_CP + " FETCH #CURSOR_2 INTO @CLAVECONCEPTO,@DESCRIPCION,@TIPOMOVIMIENTO" + Environment.NewLine;
                SQL_CP = SQL_CP + " WHILE @@FETCH_STATUS=0" + Environment.NewLine;
                SQL_CP = SQL_CP + " BEGIN" + Environment.NewLine;
                SQL_CP = SQL_CP + "     IF ISNULL(@CLAVECONCEPTO,'')<>'' AND ISNULL(@DESCRIPCION,'')<>''" + Environment.NewLine;
                // Builds per-receipt totals by key and movement type, aliased as a quoted string
                // with spaces in the description turned into underscores. Example: key 001,
                // description Sueldo base, type P gives S|P|_001-Sueldo_base.
                SQL_CP = SQL_CP + "          SET @PART2 = @PART2 + CHAR(13) + N',SUM(CASE WHEN R1.CLAVECONCEPTO = '''+REPLACE(@CLAVECONCEPTO,'''','''''')+''' AND R1.TIPOMOVIMIENTOSAT = '''+@TIPOMOVIMIENTO+''' THEN (R1.IMPORTEGRAVADOSAT+R1.IMPORTEEXENTOSAT+R1.DEDUCCIONIMPORTESAT) ELSE 0 END) AS  ''S|'+@TIPOMOVIMIENTO+'|_'+REPLACE(@CLAVECONCEPTO,'''','''''')+'-'+REPLACE(REPLACE(@DESCRIPCION,' ','_'),'''','''''')+''''" + Environment.NewLine;
                // These TDP references must spell each name exactly as the alias built on the line
                // above, including the space-to-underscore change. The same list is used in both
                // the select list and the GROUP BY.
                SQL_CP = SQL_CP + " \t\t SET @COLUMNAS = @COLUMNAS + CHAR(13) +N',TDP.[S|'+@TIPOMOVIMIENTO+'|_'+REPLACE(@CLAVECONCEPTO,']',']]')+'-'+REPLACE(REPLACE(@DESCRIPCION,' ','_'),']',']]')+']'" + Environment.NewLine;
                SQL_CP = SQL_CP + "     FETCH #CURSOR_2 INTO @CLAVECONCEPTO,@DESCRIPCION, @TIPOMOVIMIENTO" + Environment.NewLine;
                SQL_CP = SQL_CP + " END " + Environment.NewLine;
                SQL_CP = SQL_CP + " " + Environment.NewLine;

                // @QUERY2 creates #TOTALDEDUCCIONE_PERCEPCIONES with one row per UUID. When no
                // concept passes the filters, @PART2 is empty and the table holds only uuidsat.
                SQL_CP = SQL_CP + " SET @QUERY2 = @QUERY2 + N'SELECT R1.uuidsat '" + Environment.NewLine;
                SQL_CP = SQL_CP + " SET @QUERY2 = @QUERY2 + @PART2 + CHAR(13)" + Environment.NewLine;
                SQL_CP = SQL_CP + " SET @QUERY2 = @QUERY2 + N'INTO #TOTALDEDUCCIONE_PERCEPCIONES  '" + Environment.NewLine;
                SQL_CP = SQL_CP + " SET @QUERY2 = @QUERY2 + N'FROM #RECIBOS_1 R1  '" + Environment.NewLine;
                SQL_CP = SQL_CP + " SET @QUERY2 = @QUERY2 + N'WHERE TIPOMOVIMIENTOSAT in(''P'',''D'' )  '" + Environment.NewLine;
                SQL_CP = SQL_CP + " SET @QUERY2 = @QUERY2 + N'group by R1.uuidsat   ' + CHAR(13)" + Environment.NewLine;
                // PRINT output goes to the message stream, not to the result set that becomes the
                // DataTable.
                SQL_CP = SQL_CP + " PRINT @QUERY2" + Environment.NewLine;
                // The totals script and the final SELECT share one EXEC. A temp table created by
                // SELECT INTO inside dynamic SQL exists only until that EXEC ends, so the SELECT
                // that reads it must run in the same EXEC.
                SQL_CP = SQL_CP + " SET @QUERY = @QUERY2" + Environment.NewLine;

                // The fixed report columns are given Spanish display aliases. 'UUID Sustitución'
                // and 'Clave Banco Descripción' are always empty strings. Total Percepciones is
                // R2.PERCEPCIONES minus the summed OtroPagoImporteSAT.
                SQL_CP = SQL_CP + " SET @QUERY = @QUERY + N' SELECT R2.Estatus,R2.FECHACANCELACIONSAT AS ''Fecha Cancelación'',R2.Compl,R2.VERSIONSAT AS''Ver.'',R2.ORIGENSAT AS''Tipo'',R2.TIPONOMINA AS ''Tipo Nómina'',R2.UUIDSAT AS ''UUID'',''''AS ''UUID Sustitución'',R2.SERIESAT AS ''Serie'',R2.FOLIOSAT AS ''Folio'',R2.FECHAFACTURACION AS ''Emisión'',R2.FECHAINICIALPAGOSAT AS ''Inicio'',R2.FECHAFINALPAGOSAT AS ''Fin'',R2.FECHAPAGOSAT ''Pago'',R2.FECHATIMBRADO AS ''Timbrado'',R2.RFCPatronOrigenSAT AS ''RFC Patrón Origen'' ,R2.RFCEMISORSAT AS ''Emisor RFC'',R2.RAZONSOCIALEMISORSAT AS''Emisor Nombre'',''623'' as ''Emisor Régimen Fiscal'',R2.LUGAREXPEDICIONSAT AS ''Emisor Lugar Expedición'',R2.FORMADEPAGOSAT AS ''Forma de Pago'',R2.METODODEPAGOSAT AS ''Método de Pago'',R2.MONEDASAT AS ''Moneda'',R2.TIPOREGIMENSAT AS ''Régimen Contratación'',max(Tipo_Regimen_Descripción)as''Régimen Contratación Descripción'',R2.SUBRFCLABORASAT AS ''RFC Subcontratación'',R2.REGISTROPATRONALSAT AS ''Registro Patronal'',R2.ClaveEntFedSAT AS ''Clave Estado Labora'',R2.NumEmpleadoSAT AS ''No. Empleado'',R2.RazonSocialSAT AS ''Receptor Nombre'',R2.RFCRECEPTORSAT AS ''Receptor RFC'',R2.NumSeguridadSocialSAT AS ''No Seguro Social'',R2.CURPSAT AS ''CURP'',R2.PERIODICIDADPAGOSAT AS ''Periodicidad'',max(Tipo_Periodicidad_Descripción) as''Periodicidad Descripción''      ,R2.NUMDIASPAGADOSSAT AS ''Días Pagados''  ,R2.DEPARTAMENTOSAT ''Departamento'',R2.PUESTOSAT AS ''Puesto'',R2.RIESGOPUESTOSAT ''Riesgo Puesto'' ,R2.RIESGOPUESTOSAT_DESCRIPCION AS ''Riesgo Puesto Descripción'' ,R2.SalarioBaseCotAporSAT as ''Salario Art. 27 LSS'',R2.SalarioDiarioIntegradoSAT AS ''SDI Art. 84 LFT'',R2.FechaInicioRelLaboral AS''Ingreso'',R2.AntiguedadSAT AS ''Antigüedad'',R2.TipoContratoSAT AS''Tipo de Contrato'',R2.Tipo_Contrato_Descripción AS ''Tipo Contrato Descripción'',isnull(R2.SindicalizadoSAT,N''No'') AS ''Sindicalizado'',R2.TipoJornadaSAT AS ''Tipo de Jornada'',R2.Tipo_Jornada_Descripcion AS ''Tipo de Jornada Descripción'',R2.BancoSAT AS''Clave Banco'','''' AS ''Clave Banco Descripción'',isnull(sum(TotalSueldoSAT),0) As ''Total Sueldos'',ISNULL( SUM(R1.IMPORTEGRAVADO),0)AS''Total Percepciones Gravadas'',ISNULL( SUM(R1.IMPORTEEXENTO),0)AS''Total Percepciones Exentas''  ,R2.PERCEPCIONES -ISNULL( SUM(OtroPagoImporteSAT),0) AS ''Total Percepciones'''" + Environment.NewLine;
                // The detail figures are summed or maxed over the joined R1 lines. The Nodo flags
                // fall back to 'No' when every value is NULL.
                SQL_CP = SQL_CP + " SET @QUERY = @QUERY + N',ISNULL (sum(TotalSeparacionIndemnizacionsSAT),0)As''Total Separación Indemnización'',ISNULL ( SUM(Total_Jubilación_Pension_Retiro),0) as ''Total Jubilación Pension Retiro'', ISNULL( SUM(OtroPagoImporteSAT),0)As''Total Otros Pagos'',R2.DEDUCCIONES AS''Total Deducciones'' ,ISNULL(SUM(Total_Impuestos_Retenidos),0) AS''Total Impuestos Retenidos'',R2.NETO, isnull(sum(Subsidio_Anexo8),0) As''Subsidio Anexo8'',ISNULL( SUM(CompensacionSaldoAFavorSAT),0)As''Compensación Saldo a favor'',ISNULL( SUM(CompensacionAnioSAT ),0)As''Compensación año'',ISNULL( SUM(COMPENSACIONREMANENTESALFAVSAT),0) AS ''Compensación Remanente'',isnull(max(NodoHrsExtra),''No'') as ''NodoHrsExtra'',ISNULL( SUM(Dias_Horas_Extras_Simples),0) as''Dias Horas Extras Simples'',ISNULL( SUM(Horas_Extras_Simples),0) As''Horas Extras Simples'',ISNULL( SUM(Importe_Horas_Extras_Simples),0)As''Importe Horas Extras Simples'',ISNULL( SUM(Dias_Horas_Extras_Dobles),0)As''Dias Horas Extras Dobles'',ISNULL( SUM(Horas_Extras_Dobles),0)As ''Horas Extras Dobles'',ISNULL( SUM(Importe_Horas_Extras_Dobles),0) As ''Importe Horas Extras Dobles'',ISNULL( SUM(Dias_Horas_Extras_Triples),0) As''Dias Horas Extras Triples'',ISNULL( SUM(Horas_Extras_Triples),0)''Horas Extras Triples'',ISNULL( SUM(Importe_Horas_Extras_Triples),0) As''Importe Horas Extras Triples'',isnull(sum(Importe_Horas_Extras_Sin_Especificar),0) as ''Importe Horas Extras Sin Especificar'', ISNULL(Max(NodoIncapacidades),''No'')As ''NodoIncapacidades'',ISNULL( SUM(Dias_Incapacidad_Riesgo_de_trabajo),0)As ''Dias Incapacidad Riesgo de trabajo'',ISNULL( SUM(Importe_Incapacidad_Riesgo_de_trabajo),0) As ''Importe Incapacidad Riesgo de trabajo'',ISNULL( SUM(Dias_Incapacidad_Enfermedad_en_general),0)As ''Dias Incapacidad Enfermedad en general'',ISNULL( SUM(Importe_Incapacidad_Enfermedad_en_general),0)As''Importe Incapacidad Enfermedad en general'',ISNULL( SUM(Dias_Incapacidad_Maternidad),0)As''Dias Incapacidad Maternidad'',ISNULL( SUM(Importe_Incapacidad_Maternidad),0)As''Importe Incapacidad Maternidad'',ISNULL( SUM(Dias_Incapacidad_Cuidados_Médicos),0) As ''Dias Incapacidad Cuidados Médicos'',ISNULL( SUM(Importe_Incapacidad_Cuidados_Médicos),0) As''Importe Incapacidad_Cuidados Médicos'',isnull( Max(NodoSubcontratacion),''No'')as''NodoSubcontratacion'',isnull(MAX(NodoJubilPensi),''No'') as ''NodoJubilPensi'',isnull(Max(NodoSeparacion),''No'') As ''NodoSeparacion'',ISNULL( MAX(SEPTOTALPAGADOSAT),0) AS''Separación Total Pagado'' ,ISNULL( MAX(SepNumAniosServicio),0)As''Separación Años de Servicio'',ISNULL( max(SEPULTIMOSUELDOMENSORDSAT),0)AS ''Separación Último Sueldo Mensual Ordinario'',ISNULL( MAX(SepIngresoAcumlable),0)As''Separación Ingreso Acumulable'',ISNULL( MAX(SepIngresoNoAcumlable),0)As''Separación Ingreso No Acumulable'''"+ Environment.NewLine;
                // The pivot columns follow the fixed ones: earnings first, then deductions, then
                // the per-key totals.
                SQL_CP = SQL_CP + " SET @QUERY = @QUERY + @PERCEPCIONES + CHAR(13)" + Environment.NewLine;
                SQL_CP = SQL_CP + " SET @QUERY = @QUERY + @DEDUCCIONES + CHAR(13)" + Environment.NewLine;
                SQL_CP = SQL_CP + " SET @QUERY = @QUERY + @COLUMNAS + CHAR(13)" + Environment.NewLine;
                // The inner join repeats each receipt header once per concept line, so the SUM and
                // MAX aggregates run over that receipt's lines. The full outer join adds the
                // per-UUID totals.
                SQL_CP = SQL_CP + " SET @QUERY = @QUERY + N'FROM #RECIBOS_2 R2 INNER JOIN #RECIBOS_1 R1 ON R2.UUIDSAT=R1.UUIDSAT ' +CHAR(13)" + Environment.NewLine;
                SQL_CP = SQL_CP + " SET @QUERY = @QUERY + N' FULL OUTER JOIN #TOTALDEDUCCIONE_PERCEPCIONES TDP ON R2.UUIDSAT= TDP.UUIDSAT'+CHAR(13)" + Environment.NewLine;
                // The TDP total columns are not aggregated, so @COLUMNAS is appended to the GROUP
                // BY too. Without it the dynamic SELECT would be invalid.
                SQL_CP = SQL_CP + " SET @QUERY = @QUERY + N'GROUP BY R2.Estatus,R2.FECHACANCELACIONSAT,R2.Compl,R2.VERSIONSAT,R2.ORIGENSAT,R2.TIPONOMINA,R2.UUIDSAT,R2.SERIESAT,R2.FOLIOSAT,R2.FECHAFACTURACION,R2.FECHAINICIALPAGOSAT,R2.FECHAFINALPAGOSAT,R2.FECHAPAGOSAT,R2.FECHATIMBRADO,R2.RFCPatronOrigenSAT,R2.RFCEMISORSAT,R2.RAZONSOCIALEMISORSAT,R2.LUGAREXPEDICIONSAT,R2.FORMADEPAGOSAT,R2.METODODEPAGOSAT,R2.MONEDASAT,R2.TIPOREGIMENSAT,R2.SUBRFCLABORASAT,R2.REGISTROPATRONALSAT,R2.ClaveEntFedSAT,R2.NumEmpleadoSAT,R2.RazonSocialSAT,R2.RFCRECEPTORSAT,R2.NumSeguridadSocialSAT,R2.CURPSAT,R2.PERIODICIDADPAGOSAT,R2.DEPARTAMENTOSAT,R2.PUESTOSAT,R2.NUMDIASPAGADOSSAT,R2.SalarioBaseCotAporSAT,R2.SalarioDiarioIntegradoSAT,R2.FechaInicioRelLaboral,R2.AntiguedadSAT,R2.TipoContratoSAT,R2.Tipo_Contrato_Descripción,R2.SindicalizadoSAT,R2.TipoJornadaSAT,R2.Tipo_Jornada_Descripcion,R2.BancoSAT,R2.PERCEPCIONES,R2.DEDUCCIONES,R2.NETO,R2.TIPOCAMBIOSAT,R2.SERIES_FOLIOSSAT,R2.RIESGOPUESTOSAT,R2.RIESGOPUESTOSAT_DESCRIPCION'" + Environment.NewLine;
                SQL_CP = SQL_CP + " SET @QUERY = @QUERY + @COLUMNAS + CHAR(13)" + Environment.NewLine;
                // Rows come out ordered by emission date first, then by the remaining header
                // columns.
                SQL_CP = SQL_CP + " SET @QUERY = @QUERY + N' ORDER BY R2.FECHAFACTURACION ,R2.Estatus,R2.FECHACANCELACIONSAT,R2.Compl,R2.VERSIONSAT,R2.ORIGENSAT,R2.TIPONOMINA,R2.UUIDSAT,R2.SERIESAT,R2.FOLIOSAT,R2.FECHAINICIALPAGOSAT,R2.FECHAFINALPAGOSAT,R2.FECHAPAGOSAT,R2.FECHATIMBRADO,R2.RFCPatronOrigenSAT,R2.RFCEMISORSAT,R2.RAZONSOCIALEMISORSAT,R2.LUGAREXPEDICIONSAT,R2.FORMADEPAGOSAT,R2.METODODEPAGOSAT,R2.MONEDASAT,R2.TIPOREGIMENSAT,R2.SUBRFCLABORASAT,R2.REGISTROPATRONALSAT,R2.ClaveEntFedSAT,R2.NumEmpleadoSAT,R2.RazonSocialSAT,R2.RFCRECEPTORSAT,R2.NumSeguridadSocialSAT,R2.CURPSAT,R2.PERIODICIDADPAGOSAT,R2.DEPARTAMENTOSAT,R2.PUESTOSAT,R2.NUMDIASPAGADOSSAT,R2.SalarioBaseCotAporSAT,R2.SalarioDiarioIntegradoSAT,R2.FechaInicioRelLaboral,R2.AntiguedadSAT,R2.TipoContratoSAT,R2.Tipo_Contrato_Descripción,R2.SindicalizadoSAT,R2.TipoJornadaSAT,R2.Tipo_Jornada_Descripcion,R2.BancoSAT,R2.PERCEPCIONES,R2.DEDUCCIONES,R2.NETO,R2.TIPOCAMBIOSAT,R2.SERIES_FOLIOSSAT,R2.RIESGOPUESTOSAT,R2.RIESGOPUESTOSAT_DESCRIPCION +CHAR(13)'" + Environment.NewLine;
                SQL_CP = SQL_CP + " " + Environment.NewLine;
                SQL_CP = SQL_CP + " " + Environment.NewLine;
                SQL_CP = SQL_CP + " PRINT @QUERY" + Environment.NewLine;
                SQL_CP = SQL_CP + " " + Environment.NewLine;

                SQL_CP = SQL_CP + " --//SE OBTIENE RESULTADO DE NOMINA EN FORMATO TABLA" + Environment.NewLine;
                // The DataTable is built from the result of this EXEC's final SELECT.
                SQL_CP = SQL_CP + " EXEC (@QUERY)" + Environment.NewLine;
                SQL_CP = SQL_CP + " ----SE ELIMINAN LAS TABLAS TEMPORALES" + Environment.NewLine;
                // The totals table was created inside the EXEC and is normally already gone by
                // this point, so its drop is guarded. The two tables created directly in the batch
                // are dropped without a check.
                SQL_CP = SQL_CP + " IF OBJECT_ID('tempdb..#TOTALDEDUCCIONE_PERCEPCIONES') IS NOT NULL DROP TABLE #TOTALDEDUCCIONE_PERCEPCIONES" + Environment.NewLine;
                SQL_CP = SQL_CP + " DROP TABLE #RECIBOS_1" + Environment.NewLine;
                SQL_CP = SQL_CP + " DROP TABLE #RECIBOS_2" + Environment.NewLine;

                // The complete script goes to the database as a single command, and its result set
                // is returned as the table.
                return SqlHelper.ExecuteDatatable(SQL_CP, GLOBAL.CONFIG.SystemConnectionString, 999);

            }
            catch (Exception ex)
            {
                // Only the message is kept, prefixed with the method name, matching the wrapping
                // done in GetNominaSATFhaPago.
                throw new Exception("ExecQueryPagoSAT: " + ex.Message);
            }

        }


    }
}
