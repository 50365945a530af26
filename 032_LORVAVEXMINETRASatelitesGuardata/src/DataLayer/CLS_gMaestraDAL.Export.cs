/*
 * Builds and runs ad-hoc T-SQL queries over a master voucher header table, whose physical name
 * comes from GetHeaderTableName(BookName) and is stored in the shared HeaderTableName member, so
 * each call overwrites it. Every query method follows the same order. It resolves the table name,
 * runs up to two scalar checks that decide whether the current user is limited to assigned series
 * or branches, and folds the result into an origin filter. It then appends the date, voucher-type
 * and RFC filters and executes the text. EscapeSqlLiteral and QuoteSqlList are the only treatment
 * user-supplied values get before being spliced into SQL text.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
{
    public partial class CLS_gMaestraDAL
    {
        /// <summary>
        /// Doubles single quotes so a value can sit inside a T-SQL '...' literal, so O'Brien
        /// becomes O''Brien. Null comes back as null, which string.Format then renders as nothing.
        /// LIKE wildcards such as % and _ are left untouched.
        /// </summary>
        private static string EscapeSqlLiteral(string value)
        {
            if (value == null)
                return value;
            return value.Replace("'", "''");
        }

        /// <summary>
        /// Turns a comma-separated string into a quoted T-SQL IN list. Null returns null, and an
        /// empty string yields a single ''.
        /// </summary>
        private static string QuoteSqlList(string values)
        {
            if (values == null)
                return values;
            // Each piece is trimmed of spaces and then of stray quotes before being escaped and
            // re-quoted. For example, 'Clientes','Proveedores' splits into 'Clientes' and
            // 'Proveedores', is stripped to Clientes and Proveedores, and rebuilds as
            // 'Clientes','Proveedores'. A bare Clientes, Proveedores gives the same result. Commas
            // inside a value always split it.
            return string.Join(",", values.Split(',').Select(v => "'" + EscapeSqlLiteral(v.Trim().Trim('\'')) + "'"));
        }

        #region "GetEntities:  GetEntityObjectsbyMesAñoExportExcel(string Mes, int Anio, bool IncludeXML, )"

        /// <summary>
        /// Returns one row per matching document for a single calendar day, with the ISR and IVA
        /// retention totals summed from the retentions table. It returns null when the header table
        /// name is empty, when the query yields no table, or when the table has zero rows. Mes and
        /// Anio play no part in the WHERE clause; only specificDay limits the date.
        /// </summary>
        public System.Data.DataTable GetEntityObjectsbyMesAñoExportExcelDaybyDay(string Mes, int Anio, bool IncludeXML, EntityObjects.CLS_gMaestraInfo.FieldNames FieldName, string Origen, DateTime specificDay, string TipoComprobante, string RFCEmisorP, string RFCReceptorC)
        {
            try
            {
                CLS_MAESTRA oCLS_MAESTRA;
                oCLS_MAESTRA = new CLS_MAESTRA();
                oCLS_MAESTRA.ConnectionString = m_ConnectionString;
                // HeaderTableName is a shared member that later string.Format calls read. It must
                // be set here before any query text is built.
                HeaderTableName = oCLS_MAESTRA.GetHeaderTableName(BookName);
                string cfdRelacionadobooName = oCLS_MAESTRA.GetHeaderTableName("gComprobanteSATENC");
                string recibosSATBookName = oCLS_MAESTRA.GetHeaderTableName("gRecibosSAT");
                StringBuilder sbQuery = new StringBuilder();

                // An empty table name skips all query work and falls through to return null.
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Default origin filters, before any per-user restriction: clients and payroll
                    // receipts on one side, providers on the other.
                    string filtroAdicionalQuery = string.Format("Maestra.{0} IN ('Clientes','Recibos de Nómina')", FieldName.Origen);
                    string filtroAdicionalQueryP = string.Format("Maestra.{0} = 'Proveedores'", FieldName.Origen);
                    string filtroAdicional;
                    string filtroAdicionalTipoComprobante = string.Empty;
                    string filtroAdicionalRFC = string.Empty;
                    string sQuery;
                    // Yields 1 only when the 'aud_userserie' block is active ('A') in dbconf_bloq
                    // and the current user has at least one Aud_UserSerie row with num_doc > 0.
                    // The query always selects 0 or 1, so the int cast receives a value.
                    sQuery = string.Format("if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_userserie' and Estatus = 'A') and exists(select num_doc from Aud_UserSerie where AsignadoAUsuario = '{0}' and num_doc > 0) select 1; else select 0;", EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales));
                    int res;
                    res = (int)SqlHelper.ExecuteScalar(sQuery, PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
                    // Series restriction: client and payroll rows are then limited to series
                    // assigned to the user. Provider rows are not affected.
                    if (res > 0)
                        filtroAdicionalQuery += string.Format(" and Maestra.{0} in (select UserSerie.Serie from Aud_UserSerie UserSerie where UserSerie.AsignadoAusuario = '{1}' and UserSerie.num_doc > 0)", FieldName.Serie, EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales));

                    // The branch check runs only when the folio column is not named FolioSAT,
                    // compared case-insensitively. For FolioSAT books, provider rows are never
                    // limited by branch.
                    if (string.Compare(FieldName.Folio, "FolioSAT", true) != 0)
                    {
                        sQuery = string.Format("if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_usersucursal' and Estatus = 'A') and exists(select num_doc from Aud_UserSucursal where AsignadoAUsuario = '{0}' and num_doc > 0) select 1; else select 0;", EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales));
                        res = (int)SqlHelper.ExecuteScalar(sQuery, PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
                        if (res > 0)
                            filtroAdicionalQueryP += string.Format(" and Maestra.{0} in (select UserSucursal.Sucursal from Aud_UserSucursal UserSucursal where UserSucursal.AsignadoAusuario = '{1}' and UserSucursal.num_doc > 0)", FieldName.Sucursal, EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales));
                    }
                    // Combines both sides into one clause. With no restrictions, it reads AND
                    // ((Maestra.col = 'Proveedores') or (Maestra.col IN ('Clientes','Recibos de
                    // Nómina'))), where col is the Origen column.
                    filtroAdicional = string.Format(" AND (({0}) or ({1}))", filtroAdicionalQueryP, filtroAdicionalQuery);

                    // Despite its name, this holds the day filter. DATEDIFF(DAY, ...) = 0 matches
                    // any time on that calendar day. The date is sent as yyyyMMdd, so 5 March
                    // 2024 becomes '20240305'.
                    filtroAdicionalTipoComprobante = string.Format(" AND DATEDIFF(DAY, {0}, '{1}') = 0", FieldName.FechaFacturacion, specificDay.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture));

                    // An RFC filter is applied only when exactly one of the two RFCs is supplied.
                    // The value is uppercased before comparison. If both are supplied, or neither,
                    // no RFC filter is added.
                    if ((string.IsNullOrWhiteSpace(RFCReceptorC) && !string.IsNullOrWhiteSpace(RFCEmisorP)))
                        filtroAdicionalRFC = string.Format(" AND {0} = '{1}'", FieldName.RFCEmisor, EscapeSqlLiteral(RFCEmisorP.ToUpper()));

                    // This branch and the one above are mutually exclusive, so at most one RFC
                    // condition ends up in filtroAdicionalRFC.
                    if ((string.IsNullOrWhiteSpace(RFCEmisorP) && !string.IsNullOrWhiteSpace(RFCReceptorC)))
                        filtroAdicionalRFC = string.Format(" AND {0} = '{1}'", FieldName.RFCReceptor, EscapeSqlLiteral(RFCReceptorC.ToUpper()));

                    // sbsQuery is a second reference to the same builder as sbQuery, so everything
                    // appended through it lands in sbQuery.
                    StringBuilder sbsQuery = sbQuery;
                    sbsQuery.AppendLine(string.Format("SELECT Maestra.{0}, {1}, {2}, {3}, {4},", FieldName.ID, FieldName.AgrupacionId, FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado));
                    sbsQuery.AppendLine(string.Format("{0}, {1}, {2}, {3},", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaGeneracionPoliza, FieldName.FechaPago));
                    sbsQuery.AppendLine(string.Format("{0}, {1}, {2}, {3}, {4},", FieldName.FechaTimbrado, FieldName.Folio, FieldName.IdPDF, FieldName.Informacion, FieldName.IsValid));
                    sbsQuery.AppendLine(string.Format("{0}, {1}, {2}, {3}, {4},", FieldName.Iva, FieldName.Mes, FieldName.Moneda, FieldName.Origen, FieldName.PeriodicidadPago));
                    sbsQuery.AppendLine(string.Format("{0}, {1}, {2}, {3}, {4},", FieldName.PolizaGenerada, FieldName.RazonSocialEmisor, FieldName.RazonSocialReceptor, FieldName.RFCEmisor, FieldName.RFCReceptor));
                    sbsQuery.AppendLine(string.Format("{0}, {1}, LOWER({2}) AS {2}, {3}, {4},", FieldName.Serie, FieldName.Subtotal, FieldName.TipoComprobante, FieldName.TipoDeCambio, FieldName.TipoNomina));
                    sbsQuery.AppendLine(string.Format("{0}, {1},", FieldName.Total, FieldName.uuid));
                    sbsQuery.AppendLine(string.Format("{0},", FieldName.AcuseCancelado));
                    sbsQuery.AppendLine(string.Format("{0},", FieldName.Descuento));
                    sbsQuery.AppendLine(string.Format("{0},{1},", FieldName.ISHPorcentaje, FieldName.ISHImporte));
                    sbsQuery.AppendLine(string.Format("{0},", FieldName.VersionCFDI));
                    sbsQuery.AppendLine(string.Format("{0},", FieldName.FormaDePago));
                    sbsQuery.AppendLine(string.Format("{0}", FieldName.MetodoDePago));
                    sbsQuery.AppendLine(string.Format(",{0},", FieldName.MontoPago));
                    // These sums are why the query needs GROUP BY. The retentions join can give
                    // several rows per document, and the sums fold them into one. A document with
                    // no retentions gets 0, because the CASE yields 0 for the null join row.
                    sbsQuery.AppendLine(string.Format("SUM(CASE WHEN IR.impuesto ='ISR' THEN IR.importe ELSE 0 END) AS 'ISR RETENIDO',"));
                    sbsQuery.AppendLine(string.Format("SUM(CASE WHEN IR.impuesto ='IVA' THEN IR.importe ELSE 0 END) AS 'IVA RETENIDO'"));
                    if (IncludeXML)
                        sbsQuery.AppendLine(string.Format(",{0}", FieldName.XML));
                    // The table name is spliced in directly from GetHeaderTableName's result, and
                    // the alias Maestra is referenced by the filters built above.
                    sbsQuery.AppendLine(string.Format("FROM {0} Maestra ", HeaderTableName));

                    // A document with two ISR retention rows of 100 and 50 shows ISR RETENIDO =
                    // 150 after grouping.
                    sbsQuery.AppendLine(string.Format("LEFT JOIN Aud_ImpuestosRetenciones IR ON IR.IdComprobante = Maestra.NUM_DOC "));
                    // DISTINCT keeps at most one row per IdComprobante, so this left join cannot
                    // multiply rows or inflate the retention sums.
                    sbsQuery.AppendLine(string.Format("LEFT JOIN (SELECT DISTINCT IdComprobante FROM Aud_ImpuestosTraslados) IT ON IT.IdComprobante = Maestra.NUM_DOC "));

                    // Only placeholders 5 through 10 and 12 are used, so the other format
                    // arguments are ignored. TipoComprobante goes through LIKE, meaning a value
                    // containing % matches by pattern. Origen is wrapped in quotes before
                    // QuoteSqlList strips and rebuilds them, so Clientes,Proveedores becomes
                    // 'Clientes','Proveedores'.
                    sbsQuery.AppendLine(string.Format(" WHERE (Maestra.NUM_DOC > 0) AND ({5} IN ({6})){7} AND {8} LIKE '{9}' {10} {12} "
                , HeaderTableName, Mes, Anio, FieldName.Mes, FieldName.Año, FieldName.Origen, QuoteSqlList("'" + Origen + "'"), filtroAdicional, FieldName.TipoComprobante, EscapeSqlLiteral(TipoComprobante), filtroAdicionalTipoComprobante, FieldName.ID, filtroAdicionalRFC));


                    // The GROUP BY list must mirror every non-aggregated column in the SELECT
                    // above. Adding a selected column without adding it here makes SQL Server
                    // reject the query.
                    sbsQuery.AppendLine(string.Format(" GROUP BY Maestra.{0}, {1}, {2}, {3}, {4},", FieldName.ID, FieldName.AgrupacionId, FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado));
                    sbsQuery.AppendLine(string.Format("{0}, {1}, {2}, {3},", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaGeneracionPoliza, FieldName.FechaPago));
                    sbsQuery.AppendLine(string.Format("{0}, {1}, {2}, {3}, {4},", FieldName.FechaTimbrado, FieldName.Folio, FieldName.IdPDF, FieldName.Informacion, FieldName.IsValid));
                    sbsQuery.AppendLine(string.Format("{0}, {1}, {2}, {3}, {4},", FieldName.Iva, FieldName.Mes, FieldName.Moneda, FieldName.Origen, FieldName.PeriodicidadPago));
                    sbsQuery.AppendLine(string.Format("{0}, {1}, {2}, {3}, {4},", FieldName.PolizaGenerada, FieldName.RazonSocialEmisor, FieldName.RazonSocialReceptor, FieldName.RFCEmisor, FieldName.RFCReceptor));
                    // The GROUP BY repeats the LOWER(...) expression rather than its alias,
                    // because T-SQL does not allow SELECT aliases in GROUP BY.
                    sbsQuery.AppendLine(string.Format("{0}, {1}, LOWER({2}), {3}, {4},", FieldName.Serie, FieldName.Subtotal, FieldName.TipoComprobante, FieldName.TipoDeCambio, FieldName.TipoNomina));
                    sbsQuery.AppendLine(string.Format("{0}, {1},", FieldName.Total, FieldName.uuid));
                    sbsQuery.AppendLine(string.Format("{0},", FieldName.AcuseCancelado));
                    sbsQuery.AppendLine(string.Format("{0},", FieldName.Descuento));
                    sbsQuery.AppendLine(string.Format("{0},{1},", FieldName.ISHPorcentaje, FieldName.ISHImporte));
                    sbsQuery.AppendLine(string.Format("{0},", FieldName.VersionCFDI));
                    sbsQuery.AppendLine(string.Format("{0},", FieldName.FormaDePago));
                    sbsQuery.AppendLine(string.Format("{0}", FieldName.MetodoDePago));
                    sbsQuery.AppendLine(string.Format(",{0}", FieldName.MontoPago));
                    if (IncludeXML)
                        sbsQuery.AppendLine(string.Format(",{0}", FieldName.XML));
                    // Of all the arguments, only {11} (the ID column) is used here.
                    sbsQuery.AppendLine(string.Format(" ORDER BY {11}"
                , HeaderTableName, Mes, Anio, FieldName.Mes, FieldName.Año, FieldName.Origen, Origen, filtroAdicional, FieldName.TipoComprobante, TipoComprobante, filtroAdicionalTipoComprobante, FieldName.ID, filtroAdicionalRFC));

                    // Only the alias is cleared. sbQuery still holds the full query text used on
                    // the next line.
                    sbsQuery = null;
                    // Executed against ConnectionString, while the user-restriction checks above
                    // run against the system connection string.
                    DataTable dt = SqlHelper.ExecuteDatatable(sbQuery.ToString(), ConnectionString, 900);
                    if (dt != null)
                    {
                        // An empty result is reported as null rather than as an empty table, so
                        // callers must check for null.
                        if (dt.Rows.Count > 0)
                            return dt;
                        else
                            return null;
                    }
                }

                return null;                

            }
            catch (System.Exception ex)
            {
                // Any failure, including SQL errors and the scalar casts, reaches the caller as a
                // plain System.Exception carrying only the original message.
                throw new System.Exception(ex.Message);
            }
        }


        /// <summary>
        /// Like the day-by-day export, but it selects only the ID, grouping, year, cancellation,
        /// total and uuid columns, with no retention joins or grouping. All queries, including the
        /// user-restriction checks, run on the ConnectionString parameter, which hides the member
        /// of the same name. It returns null on an empty table name, a missing table or zero rows.
        /// </summary>
        public System.Data.DataTable GetEntityObjectsbyExport_XML_PDF_DaybyDay(string Mes, int Anio, bool IncludeXML, EntityObjects.CLS_gMaestraInfo.FieldNames FieldName, string Origen, DateTime specificDay, string TipoComprobante, string RFCEmisorP, string RFCReceptorC, string ConnectionString)
        {
            try
            {
                CLS_MAESTRA oCLS_MAESTRA;
                oCLS_MAESTRA = new CLS_MAESTRA();
                // The header table name is resolved on the caller's connection, so the same
                // BookName can map to a different table per database.
                oCLS_MAESTRA.ConnectionString = ConnectionString;
                HeaderTableName = oCLS_MAESTRA.GetHeaderTableName(BookName);
                string cfdRelacionadobooName = oCLS_MAESTRA.GetHeaderTableName("gComprobanteSATENC");
                string recibosSATBookName = oCLS_MAESTRA.GetHeaderTableName("gRecibosSAT");
                StringBuilder sbQuery = new StringBuilder();

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    string filtroAdicionalQuery = string.Format("Maestra.{0} IN ('Clientes','Recibos de Nómina')", FieldName.Origen);
                    string filtroAdicionalQueryP = string.Format("Maestra.{0} = 'Proveedores'", FieldName.Origen);
                    string filtroAdicional;
                    string filtroAdicionalTipoComprobante = string.Empty;
                    string filtroAdicionalRFC = string.Empty;
                    string sQuery;
                    sQuery = string.Format("if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_userserie' and Estatus = 'A') and exists(select num_doc from Aud_UserSerie where AsignadoAUsuario = '{0}' and num_doc > 0) select 1; else select 0;", EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales));
                    int res;
                    // Unlike the other methods, the series and branch checks read dbconf_bloq and
                    // Aud_User* from the passed connection, not from the system connection.
                    res = (int)SqlHelper.ExecuteScalar(sQuery, ConnectionString);
                    if (res > 0)
                        filtroAdicionalQuery += string.Format(" and Maestra.{0} in (select UserSerie.Serie from Aud_UserSerie UserSerie where UserSerie.AsignadoAusuario = '{1}' and UserSerie.num_doc > 0)", FieldName.Serie, EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales));

                    if (string.Compare(FieldName.Folio, "FolioSAT", true) != 0)
                    {
                        sQuery = string.Format("if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_usersucursal' and Estatus = 'A') and exists(select num_doc from Aud_UserSucursal where AsignadoAUsuario = '{0}' and num_doc > 0) select 1; else select 0;", EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales));
                        res = (int)SqlHelper.ExecuteScalar(sQuery, ConnectionString);
                        if (res > 0)
                            filtroAdicionalQueryP += string.Format(" and Maestra.{0} in (select UserSucursal.Sucursal from Aud_UserSucursal UserSucursal where UserSucursal.AsignadoAusuario = '{1}' and UserSucursal.num_doc > 0)", FieldName.Sucursal, EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales));
                    }
                    filtroAdicional = string.Format(" AND (({0}) or ({1}))", filtroAdicionalQueryP, filtroAdicionalQuery);

                    // Same single-day condition as in the Excel export, for example '20240305' for
                    // 5 March 2024.
                    filtroAdicionalTipoComprobante = string.Format(" AND DATEDIFF(DAY, {0}, '{1}') = 0", FieldName.FechaFacturacion, specificDay.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture));

                    // Same exactly-one-RFC rule as the Excel export. Supplying both RFCs means no
                    // RFC filtering.
                    if ((string.IsNullOrWhiteSpace(RFCReceptorC) && !string.IsNullOrWhiteSpace(RFCEmisorP)))
                        filtroAdicionalRFC = string.Format(" AND {0} = '{1}'", FieldName.RFCEmisor, EscapeSqlLiteral(RFCEmisorP.ToUpper()));

                    if ((string.IsNullOrWhiteSpace(RFCEmisorP) && !string.IsNullOrWhiteSpace(RFCReceptorC)))
                        filtroAdicionalRFC = string.Format(" AND {0} = '{1}'", FieldName.RFCReceptor, EscapeSqlLiteral(RFCReceptorC.ToUpper()));


                    StringBuilder sbsQuery = sbQuery;

                    // Without aggregates there is nothing to group, so each header row that passes
                    // the filters appears once.
                    sbsQuery.AppendLine(string.Format("SELECT Maestra.{0}, {1}, {2}, {3}, {4},", FieldName.ID, FieldName.AgrupacionId, FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado));
                    sbsQuery.AppendLine(string.Format("{0}, {1}", FieldName.Total, FieldName.uuid));

                    sbsQuery.AppendLine(string.Format("FROM {0} Maestra ", HeaderTableName));

                    // The WHERE clause is identical to the Excel export's, so both methods select
                    // the same documents for the same inputs.
                    sbsQuery.AppendLine(string.Format(" WHERE (Maestra.NUM_DOC > 0) AND ({5} IN ({6})){7} AND {8} LIKE '{9}' {10} {12} "
                , HeaderTableName, Mes, Anio, FieldName.Mes, FieldName.Año, FieldName.Origen, QuoteSqlList("'" + Origen + "'"), filtroAdicional, FieldName.TipoComprobante, EscapeSqlLiteral(TipoComprobante), filtroAdicionalTipoComprobante, FieldName.ID, filtroAdicionalRFC));
                    sbsQuery.AppendLine(string.Format(" ORDER BY {0}"
                , FieldName.ID));

                    sbsQuery = null;
                    // Writes the generated SQL text to a file in the application's startup folder
                    // before executing it.
                    PROCNASA.BusinessLayer.CLS_FileAccess.WriteTextFile(Application.StartupPath + "\\QUERYCONIMPUESTOS.txt", sbQuery.ToString());
                    DataTable dt = SqlHelper.ExecuteDatatable(sbQuery.ToString(), ConnectionString, 900);
                    if (dt != null)
                    {
                        if (dt.Rows.Count > 0)
                            return dt;
                        else
                            return null;
                    }
                }

                // Also reached when the table name is empty.
                return null;

            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }


        /// <summary>
        /// Each connection is tried in order. The first one whose header table name is non-empty
        /// ends the loop once its query returns a non-null table, returning that table when it has
        /// rows and null otherwise. Connections with no header table are skipped.
        /// </summary>
        public System.Data.DataTable GetEntityObjectsToExport_XML_PDF_ByUUIDs(System.Data.DataTable UUIDs, string[] stringConnections)
        {
            try
            {
                // HeaderTableName is overwritten on every pass, so after the loop it reflects the
                // last connection examined.
                foreach (string connection in stringConnections)
                {
                    CLS_MAESTRA oCLS_MAESTRA;
                    oCLS_MAESTRA = new CLS_MAESTRA();
                    oCLS_MAESTRA.ConnectionString = connection;
                    HeaderTableName = oCLS_MAESTRA.GetHeaderTableName(BookName);
                    StringBuilder sbQuery = new StringBuilder();

                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        StringBuilder sbsQuery = sbQuery;
                        sbsQuery.AppendLine(string.Format("CREATE TABLE #TEMP1 (" + Environment.NewLine));
                        sbsQuery.AppendLine(string.Format("PARAMETRO VARCHAR (255) NOT NULL," + Environment.NewLine));
                        sbsQuery.AppendLine(string.Format(");" + Environment.NewLine));
                        sbsQuery = null;
                        DataTable dt = SqlHelper.ExecuteDatatable(sbQuery.ToString(), connection, 900);
                        if (dt != null)
                        {
                            if (dt.Rows.Count > 0)
                                return dt;
                            else
                                return null;
                        }
                    }
                }

                return null;

            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns every document for one month and year as CLS_gMaestraInfo objects, joined to the
        /// fuel statement table by uuid. It returns an empty list, never null, when nothing matches
        /// or the header table name is empty. The default Origen already holds a quoted list, and
        /// QuoteSqlList normalises it.
        /// </summary>
        public List<EntityObjects.CLS_gMaestraInfo> GetEntityObjectsbyMesAño2(string Mes, int Anio, bool IncludeXML, EntityObjects.CLS_gMaestraInfo.FieldNames FieldName, string Origen = "'Clientes','Proveedores','Recibos de Nómina'")
        {
            try
            {
                CLS_MAESTRA oCLS_MAESTRA;
                oCLS_MAESTRA = new CLS_MAESTRA();
                oCLS_MAESTRA.ConnectionString = m_ConnectionString;
                HeaderTableName = oCLS_MAESTRA.GetHeaderTableName(BookName);
                string cfdRelacionadobooName = oCLS_MAESTRA.GetHeaderTableName("gComprobanteSATENC");
                string recibosSATBookName = oCLS_MAESTRA.GetHeaderTableName("gRecibosSAT");
                string EdoCuentaBookName = ""; ;
                // When BookName equals m_BookName, the join uses the EstadoDeCuentaCombustible
                // book; any other book uses EstadoDeCuentaCombustibleSAT.
                if (BookName == m_BookName)
                    EdoCuentaBookName = oCLS_MAESTRA.GetHeaderTableName("EstadoDeCuentaCombustible");
                else
                {
                    EdoCuentaBookName = oCLS_MAESTRA.GetHeaderTableName("EstadoDeCuentaCombustibleSAT");
                }
                StringBuilder sbQuery = new StringBuilder();

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    string filtroAdicionalQuery = string.Format("Maestra.{0} IN ('Clientes','Recibos de Nómina')", FieldName.Origen);
                    string filtroAdicionalQueryP = string.Format("Maestra.{0} = 'Proveedores'", FieldName.Origen);
                    string sQuery;
                    sQuery = string.Format("if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_userserie' and Estatus = 'A') and exists(select num_doc from Aud_UserSerie where AsignadoAUsuario = '{0}' and num_doc > 0) select 1; else select 0;", EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales));
                    int res;
                    // Same series and branch restriction logic as the export methods, checked
                    // against the system connection string.
                    res = (int)SqlHelper.ExecuteScalar(sQuery, PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
                    if (res > 0)
                        filtroAdicionalQuery += string.Format(" and Maestra.{0} in (select UserSerie.Serie from Aud_UserSerie UserSerie where UserSerie.AsignadoAusuario = '{1}' and UserSerie.num_doc > 0)", FieldName.Serie, EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales));

                    if (string.Compare(FieldName.Folio, "FolioSAT", true) != 0)
                    {
                        sQuery = string.Format("if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_usersucursal' and Estatus = 'A') and exists(select num_doc from Aud_UserSucursal where AsignadoAUsuario = '{0}' and num_doc > 0) select 1; else select 0;", EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales));
                        res = (int)SqlHelper.ExecuteScalar(sQuery, PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
                        if (res > 0)
                            filtroAdicionalQueryP += string.Format(" and Maestra.{0} in (select UserSucursal.Sucursal from Aud_UserSucursal UserSucursal where UserSucursal.AsignadoAusuario = '{1}' and UserSucursal.num_doc > 0)", FieldName.Sucursal, EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales));
                    }

                    // With both restrictions active, providers are limited by branch and clients
                    // and payroll by series, each inside its own parenthesised half of the OR.
                    string filtroAdicional = string.Format(" AND (({0}) or ({1}))", filtroAdicionalQueryP, filtroAdicionalQuery);

                    StringBuilder sbsQuery = sbQuery;
                    // Every column is qualified with MAESTRA because the joined statement table
                    // has its own UUID, SUBTOTAL and TOTAL columns that would otherwise be
                    // ambiguous.
                    sbsQuery.AppendLine(string.Format("SELECT MAESTRA.{0}, MAESTRA.{1}, MAESTRA.{2}, MAESTRA.{3}, MAESTRA.{4},", FieldName.ID, FieldName.AgrupacionId, FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado));
                    sbsQuery.AppendLine(string.Format("MAESTRA.{0}, MAESTRA.{1}, MAESTRA.{2}, MAESTRA.{3},", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaGeneracionPoliza, FieldName.FechaPago));
                    sbsQuery.AppendLine(string.Format("MAESTRA.{0}, MAESTRA.{1}, MAESTRA.{2}, MAESTRA.{3}, MAESTRA.{4},", FieldName.FechaTimbrado, FieldName.Folio, FieldName.IdPDF, FieldName.Informacion, FieldName.IsValid));
                    sbsQuery.AppendLine(string.Format("MAESTRA.{0}, MAESTRA.{1}, MAESTRA.{2}, MAESTRA.{3}, MAESTRA.{4},", FieldName.Iva, FieldName.Mes, FieldName.Moneda, FieldName.Origen, FieldName.PeriodicidadPago));
                    sbsQuery.AppendLine(string.Format("MAESTRA.{0}, MAESTRA.{1}, MAESTRA.{2}, MAESTRA.{3}, MAESTRA.{4},", FieldName.PolizaGenerada, FieldName.RazonSocialEmisor, FieldName.RazonSocialReceptor, FieldName.RFCEmisor, FieldName.RFCReceptor));
                    sbsQuery.AppendLine(string.Format("MAESTRA.{0}, MAESTRA.{1}, LOWER(MAESTRA.{2}) AS {2}, MAESTRA.{3}, MAESTRA.{4},", FieldName.Serie, FieldName.Subtotal, FieldName.TipoComprobante, FieldName.TipoDeCambio, FieldName.TipoNomina));
                    sbsQuery.AppendLine(string.Format("MAESTRA.{0}, MAESTRA.{1},", FieldName.Total, FieldName.uuid));
                    sbsQuery.AppendLine(string.Format("MAESTRA.{0},", FieldName.AcuseCancelado));
                    sbsQuery.AppendLine(string.Format("MAESTRA.{0},", FieldName.Descuento));
                    sbsQuery.AppendLine(string.Format("MAESTRA.{0},MAESTRA.{1},", FieldName.ISHPorcentaje, FieldName.ISHImporte));
                    sbsQuery.AppendLine(string.Format("MAESTRA.{0},", FieldName.VersionCFDI));
                    sbsQuery.AppendLine(string.Format("MAESTRA.{0},", FieldName.FormaDePago));
                    sbsQuery.AppendLine(string.Format("MAESTRA.{0}", FieldName.MetodoDePago));
                    sbsQuery.AppendLine(string.Format(",MAESTRA.{0}", FieldName.MontoPago));
                    if (IncludeXML)
                        sbsQuery.AppendLine(string.Format(",MAESTRA.{0}", FieldName.XML));

                    // Statement columns get an ECC suffix so they don't collide with the header's
                    // columns in the DataTable. For documents with no matching statement row they
                    // come back as DBNull.
                    sbsQuery.AppendLine(",ECCombustible.UUID as UUIDECC ,ECCombustible.TIPOOPERACION as TIPOOPERACIONECC,ECCombustible.NUMERODECUENTA as NUMERODECUENTAECC ,ECCombustible.SUBTOTAL as SUBTOTALECC,ECCombustible.TOTAL as TOTALECC");
                    // Month and year are matched exactly as text literals, for example Año =
                    // '2024' and Mes = '03'. A document whose uuid matches several statement rows
                    // appears once per match.
                    sbsQuery.AppendLine(string.Format(@"FROM {0} Maestra
                        LEFT OUTER JOIN {8} ECCombustible ON ECCombustible.UUID=Maestra.{9}
                        WHERE (MAESTRA.NUM_DOC > 0) AND ({4} = '{2}') AND ({3} = '{1}') AND ({5} IN ({6})){7}"
                , HeaderTableName, EscapeSqlLiteral(Mes), Anio, FieldName.Mes, FieldName.Año, FieldName.Origen, QuoteSqlList(Origen), filtroAdicional, EdoCuentaBookName, FieldName.uuid));

                    // Clearing the alias leaves the builder reachable through sbQuery.
                    sbsQuery = null;
                    DataTable dt = SqlHelper.ExecuteDatatable(sbQuery.ToString(), ConnectionString, 900);
                    if (dt != null)
                    {
                        // Each row is converted by GetEntityObjects with the same FieldName map
                        // that built the column list, so the two must stay in step.
                        if (dt.Rows.Count > 0)
                            return (from DataRow dr in dt.Rows select GetEntityObjects(dr, FieldName)).ToList();
                    }
                }

                // A null table or zero rows also end here, giving an empty list.
                return new List<EntityObjects.CLS_gMaestraInfo>();                


            }
            catch (System.Exception ex)
            {
                // Errors are rethrown as a new System.Exception with the same message, so callers
                // cannot catch by the original exception type.
                throw new System.Exception(ex.Message);
            }
        }
        #endregion 

    }

}
