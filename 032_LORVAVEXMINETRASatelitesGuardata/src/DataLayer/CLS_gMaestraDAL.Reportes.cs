/*
 * Looks up master records and builds payroll report SQL against header tables whose names
 * CLS_MAESTRA resolves from book keys. GetEntitydtbyUUID runs its own query: it checks
 * system-level lock settings for the current user's initials, turns them into series and branch
 * filters, and returns the matching rows for one UUID or null. GetNominaExcelRFC and GetNomina run
 * nothing. They return a T-SQL batch as text, and the caller executes it. That batch uses @FECHA_I
 * and @FECHA_F, plus @RFC for the Excel variant, without declaring them, so the caller's batch
 * must define them before this text runs.
 */
#region Imports
using System;
using System.Data;
using LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using System.Text;
using System.Text.RegularExpressions;
#endregion

namespace LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
{
	public class CLS_gMaestraDAL
	{
		#region Campos MaestraDAL
		/// <summary>
		/// Book key for the master table. The report methods append "SAT" to it, giving
		/// "gMaestraSAT" for the satellite variant.
		/// </summary>
		public const string m_BookName = "gMaestra";
		/// <summary>
		/// Set by GetEntitydtbyUUID on every call and read only inside that call. Two concurrent
		/// calls on the same instance overwrite each other's value.
		/// </summary>
		private string HeaderTableName;

		#endregion

		#region Propiedades
		/// <summary>
		/// GetEntitydtbyUUID resolves its table through this overridable property. The report
		/// methods use m_BookName directly, so an override changes only the UUID lookup.
		/// </summary>
		public virtual string BookName
		{
			get
			{
				return m_BookName;
			}
		}

		/// <summary>
		/// GetEntitydtbyUUID needs this set beforehand. It goes to CLS_MAESTRA for table resolution
		/// and is also used to run the final query. The lock checks use
		/// CONFIG.SystemConnectionString instead.
		/// </summary>
		private string m_ConnectionString;
		public string ConnectionString
		{
			get
			{
				return m_ConnectionString;
			}
			set
			{
				m_ConnectionString = value;
			}
		}
		/// <summary>
		/// Returns a new FieldNames instance on every access rather than a cached one.
		/// </summary>
		public virtual CLS_gMaestraInfo.FieldNames FieldName
		{
			get
			{
				return new CLS_gMaestraInfo.FieldNames();
			}
		}
		#endregion
		#region Métodos
		#region Métodos de Consulta
		/// <summary>
		/// Metodo implementado para buscar por UUID un registro en maestra GUARDATA
		/// </summary>
        public System.Data.DataTable GetEntitydtbyUUID(Boolean IncludeXML, CLS_gMaestraInfo.FieldNames FieldName, String UUID, String Origen = "'Clientes','Proveedores','Recibos de Nómina'")
        {
            // Every exception, including the ArgumentException for a bad Origen, is rethrown as a
            // plain Exception carrying only the message, so callers lose the original type and
            // stack trace.
            try
            {
                CLS_MAESTRA CLS_MAESTRA = new CLS_MAESTRA();
                CLS_MAESTRA.ConnectionString = m_ConnectionString;
                // When the book resolves to a null or empty table name, the whole query block is
                // skipped and the method returns null.
                this.HeaderTableName = CLS_MAESTRA.GetHeaderTableName(BookName);
                StringBuilder Query = new StringBuilder();
                if ((!string.IsNullOrEmpty(HeaderTableName)))
                {
                    // Origen is pasted unescaped into an IN (...) list, so it must be one or more
                    // single-quoted literals separated by commas. For example,
                    // "'Clientes','Proveedores'" passes, "Clientes" fails, and "'O''Brien'" passes
                    // because doubled quotes are allowed inside a literal.
                    if (!IsSqlLiteralList(Origen))
                        throw new ArgumentException("Origen", "Origen");

                    // There are two separate filters: one for the client and payroll-receipt
                    // origins and one for suppliers. Each can gain its own restriction before both
                    // are joined with OR.
                    String FiltroUsuarios = String.Format("Maestra.{0} IN ('Clientes','Recibos de Nómina')", FieldName.Origen);
                    String FiltroProveedores = String.Format("Maestra.{0} = 'Proveedores'", FieldName.Origen);
                    String CondicionOr = String.Empty;
                    // Escaped because the initials are embedded between single quotes in the lock
                    // queries and in the subquery filters below.
                    String Iniciales = EscapeSqlLiteral(gUsuario.Iniciales);

                    // The script yields 1 only when the series lock row in dbconf_bloq is active
                    // ('A') and the user has at least one Aud_UserSerie row with num_doc > 0.
                    // Otherwise it yields 0, and client and receipt rows stay unrestricted by
                    // series.
                    String Query_Bloqueo_Serie = String.Format("if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_userserie' and Estatus = 'A') and exists(select num_doc from Aud_UserSerie where AsignadoAUsuario = '{0}' and num_doc > 0) select 1; else select 0;", Iniciales);
                    Int32 Bloqueo_Serie = Convert.ToInt32(SqlHelper.ExecuteScalar(Query_Bloqueo_Serie, CONFIG.SystemConnectionString));
                    // With the series lock on, client and payroll rows are limited to series
                    // assigned to these initials. Supplier rows are not affected by this step.
                    if (Bloqueo_Serie > 0)
                        FiltroUsuarios = FiltroUsuarios + String.Format(" and Maestra.{0} in (select UserSerie.Serie from Aud_UserSerie UserSerie where UserSerie.AsignadoAusuario = '{1}' and UserSerie.num_doc > 0)", FieldName.Serie, Iniciales);

                    // When the field set's Folio name equals "FolioSAT", compared
                    // case-insensitively, the branch lock is never queried, and supplier rows are
                    // filtered by origin alone.
                    if (String.Compare(FieldName.Folio, "FolioSAT", true) != 0)
                    {
                        // Reuses the same variables for the branch lock. The result is again 1
                        // only when the lock is active and the user has assigned branches with
                        // num_doc > 0.
                        Query_Bloqueo_Serie = String.Format("if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_usersucursal' and Estatus = 'A') and exists(select num_doc from Aud_UserSucursal where AsignadoAUsuario = '{0}' and num_doc > 0) select 1; else select 0;", Iniciales);
                        Bloqueo_Serie = Convert.ToInt32(SqlHelper.ExecuteScalar(Query_Bloqueo_Serie, CONFIG.SystemConnectionString));
                        // Restricts supplier rows to the branches assigned to the user, matched
                        // against the table's Sucursal column.
                        if (Bloqueo_Serie > 0)
                            FiltroProveedores = FiltroProveedores + String.Format(" and Maestra.{0} in (select UserSucursal.Sucursal from Aud_UserSucursal UserSucursal where UserSucursal.AsignadoAusuario = '{1}' and UserSucursal.num_doc > 0)", FieldName.Sucursal, Iniciales);
                    }

                    // With no locks active, this gives " AND ((Maestra.<Origen> = 'Proveedores')
                    // or (Maestra.<Origen> IN ('Clientes','Recibos de Nómina')))". A row whose
                    // origin appears in Origen but is none of these three is therefore still
                    // excluded.
                    CondicionOr = String.Format(" AND (({0}) or ({1}))", FiltroProveedores, FiltroUsuarios);

                    DataTable DataQuery;

                    // ID is aliased as [ID] whatever its column name is, so callers can read it
                    // under that fixed name.
                    Query.AppendLine(String.Format("SELECT {0} [ID], {1}, {2}, {3}, {4},", FieldName.ID, FieldName.AgrupacionId, FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado));
                    Query.AppendLine(String.Format("{0}, {1}, {2}, {3},", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaGeneracionPoliza, FieldName.FechaPago));
                    Query.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4},", FieldName.FechaTimbrado, FieldName.Folio, FieldName.IdPDF, FieldName.Informacion, FieldName.IsValid));
                    Query.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4},", FieldName.Iva, FieldName.Mes, FieldName.Moneda, FieldName.Origen, FieldName.PeriodicidadPago));
                    Query.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4},", FieldName.PolizaGenerada, FieldName.RazonSocialEmisor, FieldName.RazonSocialReceptor, FieldName.RFCEmisor, FieldName.RFCReceptor));
                    // TipoComprobante is lowercased but keeps its own column name as the alias, so
                    // readers of the row see the same column name.
                    Query.AppendLine(String.Format("{0}, {1}, LOWER({2}) AS {2}, {3}, {4},", FieldName.Serie, FieldName.Subtotal, FieldName.TipoComprobante, FieldName.TipoDeCambio, FieldName.TipoNomina));
                    Query.AppendLine(String.Format("{0}, {1},", FieldName.Total, FieldName.uuid));
                    Query.AppendLine(String.Format("{0},", FieldName.AcuseCancelado));
                    Query.AppendLine(String.Format("{0},", FieldName.Descuento));
                    Query.AppendLine(String.Format("{0},{1},", FieldName.ISHPorcentaje, FieldName.ISHImporte));
                    Query.AppendLine(String.Format("{0},", FieldName.VersionCFDI));
                    Query.AppendLine(String.Format("{0},", FieldName.FormaDePago));
                    Query.AppendLine(String.Format("{0}", FieldName.MetodoDePago));
                    Query.AppendLine(String.Format(",{0}", FieldName.MontoPago));
                    // The XML column is added only on request. Without it, the column list ends at
                    // MontoPago with no trailing comma.
                    if (IncludeXML)
                        Query.AppendLine(String.Format(",{0}", FieldName.XML));
                    // The final filter requires NUM_DOC > 0, an origin in Origen, the OR
                    // condition, and an exact UUID match. A UUID such as ab'c is written as
                    // 'ab''c'. A null UUID is formatted as an empty literal ''.
                    Query.AppendLine(String.Format("FROM {0} Maestra WHERE (NUM_DOC > 0) AND ({1} IN ({2})){3} AND {4}='{5}'", HeaderTableName, FieldName.Origen, Origen, CondicionOr, FieldName.uuid, EscapeSqlLiteral(UUID)));

                    DataQuery = SqlHelper.ExecuteDatatable(Query.ToString(), ConnectionString, 900);

                    // An empty result returns null, just like an unresolved table, so callers
                    // cannot tell the two cases apart.
                    if ((DataQuery != null) && (DataQuery.Rows.Count > 0))
                        return DataQuery;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

            return null;
        }

        /// <summary>
        /// Doubles each single quote so the value can sit inside a '...' T-SQL literal. For
        /// example, O'Neil becomes O''Neil. A null input returns null, which String.Format then
        /// renders as an empty string.
        /// </summary>
        private static String EscapeSqlLiteral(String Value)
        {
            return (Value == null) ? null : Value.Replace("'", "''");
        }

        private static Boolean IsSqlLiteralList(String Value)
        {
            // Matches optional spaces, then a quoted literal whose inside holds no bare quote
            // (only characters other than ' or the pair ''), then any number of comma-separated
            // further literals, then optional spaces. Whitespace alone and unquoted text both
            // fail.
            return (Value != null) && Regex.IsMatch(Value, @"^\s*'(?:[^']|'')*'(?:\s*,\s*'(?:[^']|'')*')*\s*$");
        }
        #endregion
        #region Métodos de Reportes
        public String GetNominaExcelRFC(Int32 Satellite, CLS_gMaestraInfo.FieldNames FieldsMaestra, CLS_gComprobanteInfo.FieldNames FieldsComprobante, CLS_ReciboInfo.FieldNames FieldsRecibo)
        {
            string Query = string.Empty;
            try
            {
                CLS_MAESTRA CLS_MAESTRA = new CLS_MAESTRA();
                string HeaderTable = string.Empty;
                string HeaderTable_Comprobante = string.Empty;
                string HeaderTable_Recibos = string.Empty;

                // A Satellite value of 1 selects the SAT-suffixed books: gMaestraSAT,
                // gComprobanteSATENC and gRecibosSAT. Any other value, including 0 or negative,
                // selects the plain books.
                if (Satellite == 1)
                {
                    HeaderTable = CLS_MAESTRA.GetHeaderTableName(String.Format("{0}SAT", m_BookName));
                    HeaderTable_Comprobante = CLS_MAESTRA.GetHeaderTableName("gComprobanteSATENC");
                    HeaderTable_Recibos = CLS_MAESTRA.GetHeaderTableName("gRecibosSAT");
                }
                else
                {
                    HeaderTable = CLS_MAESTRA.GetHeaderTableName(m_BookName);
                    HeaderTable_Comprobante = CLS_MAESTRA.GetHeaderTableName("gComprobanteENC");
                    HeaderTable_Recibos = CLS_MAESTRA.GetHeaderTableName("gRecibos");
                }

                #region Armar Query
                StringBuilder QueryNomina = new StringBuilder();
                QueryNomina.AppendLine(String.Format("DECLARE @QUERY NVARCHAR(MAX)"));
                QueryNomina.AppendLine(String.Format("DECLARE @CLAVECONCEPTO NVARCHAR(10)"));
                QueryNomina.AppendLine(String.Format("DECLARE @CONCEPTO NVARCHAR(100)"));
                QueryNomina.AppendLine(String.Format("DECLARE @IMPORTEGRAVADO NUMERIC(18,2)"));
                QueryNomina.AppendLine(String.Format("DECLARE @IMPORTEEXENTO NUMERIC(18,2)"));
                QueryNomina.AppendLine(String.Format("DECLARE @DEDUCCIONIMPORTE NUMERIC(18,2)"));
                QueryNomina.AppendLine(String.Format("DECLARE @PART1 NVARCHAR(MAX)"));
                QueryNomina.AppendLine(String.Format("SET @PART1=''"));
                QueryNomina.AppendLine(String.Format("SET @QUERY=''"));
                QueryNomina.AppendLine(String.Format("DECLARE @RECIBOS NVARCHAR(MAX)"));
                // A NEWID without hyphens, 32 hex characters, makes the global temp table names
                // unique per execution. Global ## tables are visible across sessions, so a fixed
                // name would collide between concurrent runs.
                QueryNomina.AppendLine(String.Format("DECLARE @SUFIJO NVARCHAR(32) = REPLACE(CONVERT(NVARCHAR(36), NEWID()), '-', '')"));
                QueryNomina.AppendLine(String.Format("--//SE OBTIENEN LOS RECIBOS EN EL RANGO DE FECHAS INDICADO."));
                // This SELECT lives inside the string literal @RECIBOS, so the SQL literals inside
                // it are written with doubled quotes (''P'', ''RECIBOS DE NÓMINA''). The RFC list
                // is spliced in raw through '+@RFC+'.
                QueryNomina.AppendLine(String.Format("SET @RECIBOS = 'SELECT M.{0}", FieldsMaestra.Origen));
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.Serie));
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.Folio));
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.uuid));
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.RFCReceptor));
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.RazonSocialReceptor));
                QueryNomina.AppendLine(String.Format(",M.{0} AS PERCEPCIONES", FieldsMaestra.Subtotal));
                QueryNomina.AppendLine(String.Format(",M.{0} AS DEDUCCIONES", FieldsMaestra.Descuento));
                QueryNomina.AppendLine(String.Format(",M.{0} AS NETO", FieldsMaestra.Total));
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.Moneda));
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.TipoDeCambio));
                QueryNomina.AppendLine(String.Format(",R.{0}", FieldsRecibo.Version));
                QueryNomina.AppendLine(String.Format(",R.{0}", FieldsRecibo.TipoNomina));
                QueryNomina.AppendLine(String.Format(",R.{0}", FieldsRecibo.Series_Folios));
                QueryNomina.AppendLine(String.Format(",R.{0}", FieldsRecibo.TipoRegimen));
                QueryNomina.AppendLine(String.Format(",R.{0}", FieldsRecibo.TipoMovimiento));
                QueryNomina.AppendLine(String.Format(",R.{0}", FieldsRecibo.Departamento));
                QueryNomina.AppendLine(String.Format(",R.{0}", FieldsRecibo.Puesto));
                QueryNomina.AppendLine(String.Format(",R.{0}", FieldsRecibo.NumEmpleado));
                QueryNomina.AppendLine(String.Format(",R.{0}", FieldsRecibo.PeriodicidadPago));
                // Convert style 105 renders the dates as dd-mm-yyyy text, so the pivot groups and
                // displays them as strings.
                QueryNomina.AppendLine(String.Format(",CONVERT(NVARCHAR(15),R.{0},105) AS {1}", FieldsRecibo.FechaPago, FieldsRecibo.FechaPago));
                QueryNomina.AppendLine(String.Format(",CONVERT(NVARCHAR(15),R.{0},105) AS {1}", FieldsRecibo.FechaInicialPago, FieldsRecibo.FechaInicialPago));
                QueryNomina.AppendLine(String.Format(",CONVERT(NVARCHAR(15),R.{0},105) AS {1}", FieldsRecibo.FechaFinalPago, FieldsRecibo.FechaFinalPago));
                QueryNomina.AppendLine(String.Format(" ,ISNULL(R.{0},0) AS {1}", FieldsRecibo.NumDiasPagados, FieldsRecibo.NumDiasPagados));

                // For TipoMovimiento P or D, the concept key comes from the perception/deduction
                // type. For O it comes from the other-payment type. Any other value yields NULL,
                // and the cursor loop skips those rows.
                QueryNomina.AppendLine(String.Format(",(CASE R.{0}", FieldsRecibo.TipoMovimiento));
                QueryNomina.AppendLine(String.Format("       WHEN ''P'' THEN R.{0}", FieldsRecibo.TipoPercepcion_Deduccion));
                QueryNomina.AppendLine(String.Format("       WHEN ''D'' THEN R.{0}", FieldsRecibo.TipoPercepcion_Deduccion));
                QueryNomina.AppendLine(String.Format("       WHEN ''O'' THEN R.{0}", FieldsRecibo.TipoOtroPago));
                QueryNomina.AppendLine(String.Format("  END) AS CLAVECONCEPTO"));
                QueryNomina.AppendLine(String.Format(",(CASE R.{0}", FieldsRecibo.TipoMovimiento));
                QueryNomina.AppendLine(String.Format("       WHEN ''P'' THEN R.{0}", FieldsRecibo.Concepto));
                QueryNomina.AppendLine(String.Format("      WHEN ''D'' THEN R.{0}", FieldsRecibo.Concepto));
                QueryNomina.AppendLine(String.Format("       WHEN ''O'' THEN R.{0}", FieldsRecibo.OtroPagoConcepto));
                QueryNomina.AppendLine(String.Format("  END) AS {0}", FieldsRecibo.Concepto));
                QueryNomina.AppendLine(String.Format(" ,ISNULL(R.{0},0) AS {1}", FieldsRecibo.ImporteGravado, FieldsRecibo.ImporteGravado));
                QueryNomina.AppendLine(String.Format(",(CASE R.{0}", FieldsRecibo.TipoMovimiento));
                QueryNomina.AppendLine(String.Format("      WHEN ''P'' THEN ISNULL(R.{0},0) ", FieldsRecibo.ImporteExento));
                QueryNomina.AppendLine(String.Format("       WHEN ''D'' THEN ISNULL(R.{0},0)", FieldsRecibo.ImporteExento));
                // For other payments (O), the other-payment amount is placed in the exempt column,
                // so the pivot later adds it through ImporteExento.
                QueryNomina.AppendLine(String.Format("       WHEN ''O'' THEN ISNULL(R.{0},0)", FieldsRecibo.OtroPagoImporte));
                QueryNomina.AppendLine(String.Format("  END) AS {0}", FieldsRecibo.ImporteExento));
                QueryNomina.AppendLine(String.Format(",ISNULL(R.{0},0) AS {1}", FieldsRecibo.DeduccionImporte, FieldsRecibo.DeduccionImporte));
                // The table is created inside dynamic SQL, and a local #table made there would
                // vanish when sp_executesql returns. A global ## table survives for the later EXEC
                // steps in the same batch.
                QueryNomina.AppendLine(String.Format("INTO ##RECIBOS_1_'+@SUFIJO+' "));
                QueryNomina.AppendLine(String.Format("FROM {0} M ", HeaderTable));
                // The join uses LIKE rather than =, so any % or _ in the master's payroll key acts
                // as a wildcard against the receipt key.
                QueryNomina.AppendLine(String.Format("        INNER JOIN {0} R ON R.{1} like M.{2} ", HeaderTable_Recibos, FieldsRecibo.ClaveNomina, FieldsMaestra.ClaveNomina));
                QueryNomina.AppendLine(String.Format("WHERE(M.{0} > 0)", FieldsMaestra.ID));
                QueryNomina.AppendLine(String.Format("       AND M.{0} = ''RECIBOS DE NÓMINA''", FieldsMaestra.Origen));
                // DATEADD(DD,0,DATEDIFF(DD,0,x)) strips the time, so both range ends are whole
                // days. A receipt stamped late in the evening of the final day still matches.
                QueryNomina.AppendLine(String.Format("        AND DATEADD(DD,0,DATEDIFF(DD,0,M.{0})) BETWEEN DATEADD(DD,0,DATEDIFF(DD,0,@FECHA_I)) AND DATEADD(DD,0,DATEDIFF(DD,0,@FECHA_F))", FieldsMaestra.FechaTimbrado));
                QueryNomina.AppendLine(String.Format("        AND ISNULL(M.{0},0) = 0", FieldsMaestra.Cancelado));
                QueryNomina.AppendLine(String.Format("AND ISNULL(M.CANCELADOSAT,0) = 0 AND M.RFCRECEPTORSAT IN('+@RFC+')'"));
                // @FECHA_I and @FECHA_F are forwarded as parameters of the inner statement. They
                // must already exist in the outer batch the caller builds around this text.
                QueryNomina.AppendLine(String.Format("EXEC sp_executesql @RECIBOS, N'@FECHA_I NVARCHAR(MAX), @FECHA_F NVARCHAR(MAX)', @FECHA_I, @FECHA_F"));
                QueryNomina.AppendLine(String.Format("--//SE OBTIENEN LOS REGISTROS INDIVIDUALES POR RECIBO DE NOMINA."));
                // Second table: DISTINCT collapses the per-concept rows to one header row per
                // receipt. It keeps the UUID so it can be joined back to the line table.
                QueryNomina.AppendLine(String.Format("SET @RECIBOS = 'SELECT DISTINCT {0}, {1}, {2}, {3}, {4}, PERCEPCIONES, DEDUCCIONES, NETO, {5}, {6}, {7}, {8}, {9}, {10}, {11}, {12}, {13}, {14}, {15}, {16}, {17}, {18}'", FieldsMaestra.Origen, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsMaestra.RFCReceptor, FieldsMaestra.RazonSocialReceptor, FieldsMaestra.Moneda, FieldsMaestra.TipoDeCambio, FieldsRecibo.Version, FieldsRecibo.TipoNomina, FieldsRecibo.Series_Folios, FieldsRecibo.TipoRegimen, FieldsRecibo.Departamento, FieldsRecibo.Puesto, FieldsRecibo.NumEmpleado, FieldsRecibo.PeriodicidadPago, FieldsRecibo.FechaPago, FieldsRecibo.FechaInicialPago, FieldsRecibo.FechaFinalPago, FieldsMaestra.uuid));
                QueryNomina.AppendLine(String.Format("SET @RECIBOS = @RECIBOS + ' INTO ##RECIBOS_2_'+@SUFIJO+' FROM ##RECIBOS_1_'+@SUFIJO"));
                QueryNomina.AppendLine(String.Format("EXEC (@RECIBOS)"));
                QueryNomina.AppendLine(String.Format("--//LOOP PARA AGREGAR COLUMNAS POR CADA CONCEPTO A TABLA TEMPORAL"));
                QueryNomina.AppendLine(String.Format("DECLARE @CURSOR_1 CURSOR"));
                // The cursor is opened inside dynamic SQL because its source table name is built
                // at run time. It is handed back through a CURSOR OUTPUT parameter so the outer
                // loop can fetch from it.
                QueryNomina.AppendLine(String.Format("SET @RECIBOS = 'SET @CURSOR_1 = CURSOR LOCAL FOR SELECT DISTINCT CLAVECONCEPTO, {0} FROM ##RECIBOS_1_'+@SUFIJO+'; OPEN @CURSOR_1'", FieldsRecibo.Concepto));
                QueryNomina.AppendLine(String.Format("EXEC sp_executesql @RECIBOS, N'@CURSOR_1 CURSOR OUTPUT', @CURSOR_1 OUTPUT"));
                QueryNomina.AppendLine(String.Format("FETCH @CURSOR_1 INTO @CLAVECONCEPTO, @CONCEPTO"));
                QueryNomina.AppendLine(String.Format("WHILE @@FETCH_STATUS=0"));
                QueryNomina.AppendLine(String.Format("BEGIN"));
                // Pairs with an empty or NULL key or concept add no column.
                QueryNomina.AppendLine(String.Format("    IF ISNULL(@CLAVECONCEPTO,'')<>'' AND ISNULL(@CONCEPTO,'')<>''"));
                // Each distinct key/concept pair adds a column that sums gravado plus exento plus
                // deducción for matching lines and adds 0 for the others. For example, key 001
                // with concept Sueldo becomes column [001-Sueldo]. Two lines of 100 and 50 with
                // that pair sum to 150.
                QueryNomina.AppendLine(String.Format("        SET @PART1 = @PART1 + CHAR(13) + N',SUM(CASE WHEN R1.CLAVECONCEPTO = '''+@CLAVECONCEPTO+''' AND R1.{0} = '''+@CONCEPTO+''' THEN (R1.{1}+R1.{2}+R1.{3}) ELSE 0 END) AS ['+@CLAVECONCEPTO+'-'+@CONCEPTO+']'", FieldsRecibo.Concepto, FieldsRecibo.ImporteGravado, FieldsRecibo.ImporteExento, FieldsRecibo.DeduccionImporte));
                QueryNomina.AppendLine(String.Format("    FETCH @CURSOR_1 INTO @CLAVECONCEPTO, @CONCEPTO "));
                QueryNomina.AppendLine(String.Format("END "));
                // The final SELECT lists 21 header columns. The UUID is used only in the join, not
                // in the select or group list.
                QueryNomina.AppendLine(String.Format("SET @QUERY = @QUERY + 'SELECT R2.{0}, R2.{1}, R2.{2}, R2.{3}, R2.{4}, R2.{5}, R2.{6}, R2.{7}, R2.{8}, R2.{9}, R2.{10}, R2.{11}, R2.{12}, R2.{13}, R2.{14}, R2.{15}, R2.{16}, R2.{17}, R2.{18}, R2.{19}, R2.{20} '", FieldsMaestra.Origen, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsMaestra.RFCReceptor, FieldsMaestra.RazonSocialReceptor, "PERCEPCIONES", "DEDUCCIONES", "NETO", FieldsMaestra.Moneda, FieldsMaestra.TipoDeCambio, FieldsRecibo.Version, FieldsRecibo.TipoNomina, FieldsRecibo.Series_Folios, FieldsRecibo.TipoRegimen, FieldsRecibo.Departamento, FieldsRecibo.Puesto, FieldsRecibo.NumEmpleado, FieldsRecibo.PeriodicidadPago, FieldsRecibo.FechaPago, FieldsRecibo.FechaInicialPago, FieldsRecibo.FechaFinalPago));
                // The concept columns gathered in @PART1 go right after the header columns. If no
                // pairs were found, the result has the header columns only.
                QueryNomina.AppendLine(String.Format("SET @QUERY = @QUERY + @PART1 + CHAR(13)"));
                // R2, the header table, is joined to R1, the lines, on UUID, so each header row
                // sees only its own receipt's lines when summed.
                QueryNomina.AppendLine(String.Format("SET @QUERY = @QUERY + 'FROM ##RECIBOS_2_'+@SUFIJO+' R2 INNER JOIN ##RECIBOS_1_'+@SUFIJO+' R1 ON R2.{0}=R1.{0} ' +CHAR(13)", FieldsMaestra.uuid));
                // Rows are grouped by the same 21 header columns, not by UUID. Receipts whose
                // header columns are all identical therefore fall into one row and have their
                // concept sums combined.
                QueryNomina.AppendLine(String.Format("SET @QUERY = @QUERY + 'GROUP BY R2.{0}, R2.{1}, R2.{2}, R2.{3}, R2.{4}, R2.{5}, R2.{6}, R2.{7}, R2.{8}, R2.{9}, R2.{10}, R2.{11}, R2.{12}, R2.{13}, R2.{14}, R2.{15}, R2.{16}, R2.{17}, R2.{18}, R2.{19}, R2.{20} '", FieldsMaestra.Origen, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsMaestra.RFCReceptor, FieldsMaestra.RazonSocialReceptor, "PERCEPCIONES", "DEDUCCIONES", "NETO", FieldsMaestra.Moneda, FieldsMaestra.TipoDeCambio, FieldsRecibo.Version, FieldsRecibo.TipoNomina, FieldsRecibo.Series_Folios, FieldsRecibo.TipoRegimen, FieldsRecibo.Departamento, FieldsRecibo.Puesto, FieldsRecibo.NumEmpleado, FieldsRecibo.PeriodicidadPago, FieldsRecibo.FechaPago, FieldsRecibo.FechaInicialPago, FieldsRecibo.FechaFinalPago));
                // Sends the generated pivot statement as an informational message alongside the
                // result set.
                QueryNomina.AppendLine(String.Format("PRINT @QUERY"));
                QueryNomina.AppendLine(String.Format("--//SE OBTIENE RESULTADO DE NOMINA EN FORMATO TABLA"));
                QueryNomina.AppendLine(String.Format("EXEC (@QUERY)"));
                QueryNomina.AppendLine(String.Format("--SE ELIMINAN LAS TABLAS TEMPORALES"));
                // Both global tables are dropped by name using the same suffix. If the batch stops
                // before this point, they remain until the creating session ends.
                QueryNomina.AppendLine(String.Format("SET @RECIBOS = 'DROP TABLE ##RECIBOS_1_'+@SUFIJO+' DROP TABLE ##RECIBOS_2_'+@SUFIJO"));
                QueryNomina.AppendLine(String.Format("EXEC (@RECIBOS)"));
                #endregion
                // Only the text is returned. No connection is opened here, and execution is up to
                // the caller.
                Query = QueryNomina.ToString();
                return Query;
            }
            catch (Exception ex)
            {
                // throw ex rethrows the same exception object but resets its stack trace to this
                // line.
                throw ex;
            }
        }

        public String GetNomina(Int32 Satellite, CLS_gMaestraInfo.FieldNames FieldsMaestra, CLS_gComprobanteInfo.FieldNames FieldsComprobante, CLS_ReciboInfo.FieldNames FieldsRecibo)
        {
            string Query = string.Empty;
            try
            {
                CLS_MAESTRA CLS_MAESTRA = new CLS_MAESTRA();
                string HeaderTable = string.Empty;
                string HeaderTable_Comprobante = string.Empty;
                string HeaderTable_Recibos = string.Empty;

                if (Satellite == 1)
                {
                    // Uses the same Satellite rule as the Excel report: 1 selects the SAT books,
                    // and anything else the plain ones.
                    HeaderTable = CLS_MAESTRA.GetHeaderTableName(String.Format("{0}SAT", m_BookName));
                    HeaderTable_Comprobante = CLS_MAESTRA.GetHeaderTableName("gComprobanteSATENC");
                    HeaderTable_Recibos = CLS_MAESTRA.GetHeaderTableName("gRecibosSAT");
                }
                else
                {
                    HeaderTable = CLS_MAESTRA.GetHeaderTableName(m_BookName);
                    HeaderTable_Comprobante = CLS_MAESTRA.GetHeaderTableName("gComprobanteENC");
                    HeaderTable_Recibos = CLS_MAESTRA.GetHeaderTableName("gRecibos");
                }

                #region Armar Query
                StringBuilder QueryNomina = new StringBuilder();
                QueryNomina.AppendLine(String.Format("DECLARE @QUERY NVARCHAR(MAX)"));
                QueryNomina.AppendLine(String.Format("DECLARE @CLAVECONCEPTO NVARCHAR(10)"));
                QueryNomina.AppendLine(String.Format("DECLARE @CONCEPTO NVARCHAR(100)"));
                QueryNomina.AppendLine(String.Format("DECLARE @IMPORTEGRAVADO NUMERIC(18,2)"));
                QueryNomina.AppendLine(String.Format("DECLARE @IMPORTEEXENTO NUMERIC(18,2)"));
                QueryNomina.AppendLine(String.Format("DECLARE @DEDUCCIONIMPORTE NUMERIC(18,2)"));
                QueryNomina.AppendLine(String.Format("DECLARE @PART1 NVARCHAR(MAX)"));
                QueryNomina.AppendLine(String.Format("SET @PART1=''"));
                QueryNomina.AppendLine(String.Format("SET @QUERY=''"));
                QueryNomina.AppendLine(String.Format("--//SE OBTIENEN LOS RECIBOS EN EL RANGO DE FECHAS INDICADO."));
                QueryNomina.AppendLine(String.Format("Select M.{0}", FieldsMaestra.Origen));
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.Serie));
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.Folio));
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.uuid));
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.RFCReceptor));
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.RazonSocialReceptor));
                QueryNomina.AppendLine(String.Format(",M.{0} AS PERCEPCIONES", FieldsMaestra.Subtotal));
                QueryNomina.AppendLine(String.Format(",M.{0} AS DEDUCCIONES", FieldsMaestra.Descuento));
                QueryNomina.AppendLine(String.Format(",M.{0} AS NETO", FieldsMaestra.Total));
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.Moneda));
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.TipoDeCambio));
                QueryNomina.AppendLine(String.Format("INTO #RECIBOS_1 "));
                QueryNomina.AppendLine(String.Format("FROM {0} M ", HeaderTable));
                QueryNomina.AppendLine(String.Format("WHERE(M.{0} > 0)", FieldsMaestra.ID));
                // This is plain SQL, not a string built inside SQL, so single quotes are enough
                // here.
                QueryNomina.AppendLine(String.Format("       AND M.{0} = 'RECIBOS DE NÓMINA'", FieldsMaestra.Origen));
                QueryNomina.AppendLine(String.Format("        AND DATEADD(DD,0,DATEDIFF(DD,0,M.{0})) BETWEEN DATEADD(DD,0,DATEDIFF(DD,0,@FECHA_I)) AND DATEADD(DD,0,DATEDIFF(DD,0,@FECHA_F))", FieldsMaestra.FechaTimbrado));
                QueryNomina.AppendLine(String.Format("        AND ISNULL(M.{0},0) = 0", FieldsMaestra.Cancelado));
                QueryNomina.AppendLine(String.Format("--//SE OBTIENEN LOS REGISTROS INDIVIDUALES POR RECIBO DE NOMINA."));
                // DISTINCT without the UUID collapses receipts that share all ten listed columns
                // into one output row.
                QueryNomina.AppendLine(String.Format("SELECT DISTINCT {0}, {1}, {2}, {3}, {4}, PERCEPCIONES, DEDUCCIONES, NETO, {5}, {6}",
                                                                        FieldsMaestra.Origen, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsMaestra.RFCReceptor, FieldsMaestra.RazonSocialReceptor, FieldsMaestra.Moneda, FieldsMaestra.TipoDeCambio));
                QueryNomina.AppendLine(String.Format("INTO #RECIBOS_2"));
                QueryNomina.AppendLine(String.Format("FROM #RECIBOS_1"));

                QueryNomina.AppendLine(String.Format("--//SE OBTIENE RESULTADO DE NOMINA EN FORMATO TABLA"));
                // The column names here are fixed literals rather than FieldsMaestra members. The
                // field set passed in must therefore map to ORIGENSAT, SERIESAT and the rest, or
                // this SELECT fails.
                QueryNomina.AppendLine(String.Format("select ORIGENSAT, SERIESAT, FOLIOSAT, RFCRECEPTORSAT, RAZONSOCIALRECEPTORSAT, PERCEPCIONES, DEDUCCIONES, NETO, MONEDASAT, TIPOCAMBIOSAT from #RECIBOS_2  "));
                QueryNomina.AppendLine(String.Format("order by ORIGENSAT, SERIESAT, FOLIOSAT, RFCRECEPTORSAT, RAZONSOCIALRECEPTORSAT, PERCEPCIONES, DEDUCCIONES, NETO, MONEDASAT, TIPOCAMBIOSAT "));
                QueryNomina.AppendLine(String.Format("--SE ELIMINAN LAS TABLAS TEMPORALES"));
                // The tables are dropped explicitly so the batch can run again on the same
                // connection. Recreating #RECIBOS_1 with SELECT INTO would fail if the table still
                // existed.
                QueryNomina.AppendLine(String.Format("DROP TABLE #RECIBOS_1"));
                QueryNomina.AppendLine(String.Format("DROP TABLE #RECIBOS_2"));
                #endregion
                Query = QueryNomina.ToString();
                return Query;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        #endregion
        #endregion
    }
}
