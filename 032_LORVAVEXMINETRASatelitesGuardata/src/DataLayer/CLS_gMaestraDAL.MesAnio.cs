/*
 * Loads fiscal document header rows for one month and year from the table that a book maps to, and
 * returns them as CLS_gMaestraInfo objects or as a raw DataTable. Three methods build a SELECT
 * text by hand. They look up the header table name, ask the system database whether series and
 * branch restrictions are active for the current user's initials, and append a filter that passes
 * Proveedores rows and Clientes or Recibos de Nómina rows, each under its own restriction. The
 * NewSP method passes its filters to a stored procedure instead. Each method stores the looked-up
 * name in the shared HeaderTableName member, and returns null or an empty list when that name is
 * empty.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using Microsoft.VisualBasic.CompilerServices;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
{
    public partial class CLS_gMaestraDAL
    {
        /// <summary>
        /// Doubles every single quote so the value can sit inside a '...' SQL literal, for example
        /// O'Brien becomes O''Brien. A null value stays null and is spliced into the query as empty
        /// text.
        /// </summary>
        private static string QuoteSqlLiteral(string value) => value?.Replace("'", "''");

        /// <summary>
        /// Turns a comma-separated list, whose items may be quoted or bare, into a list of SQL
        /// literals ready for an IN (...) clause. For example, "'Clientes', O'Brien" becomes
        /// 'Clientes','O''Brien'. Blank items are dropped, and a null input gives an empty string.
        /// </summary>
        private static string QuoteSqlLiteralList(string values)
        {
            var items = new List<string>();
            if (values == null) return string.Empty;
            foreach (string raw in values.Split(','))
            {
                string item = raw.Trim();
                if (item.Length == 0) continue;
                // Items already wrapped in quotes are unwrapped and un-doubled first, so the
                // quoting on the next line does not double their quotes a second time.
                if (item.Length >= 2 && item[0] == '\'' && item[item.Length - 1] == '\'')
                    item = item.Substring(1, item.Length - 2).Replace("''", "'");
                items.Add($"'{ QuoteSqlLiteral(item) }'");
            }
            return string.Join(",", items);
        }

        /// <summary>
        /// Uses literal column names and returns null when there are no matching rows or no header
        /// table. Iva, Subtotal and Total come back converted to pesos where applicable. A null or
        /// empty Origen falls back to the three default origins.
        /// </summary>
        public List<CLS_gMaestraInfo> GetEntityObjectsbyMesAño(string Mes, int Anio, bool IncludeXML, string Origen = "'Clientes','Proveedores','Recibos de Nómina'")
        {
            try
            {
                var cls_MAESTRA = new CLS_MAESTRA
                {
                    ConnectionString = m_ConnectionString
                };
                // Resolves the physical header table from m_BookName. The name is also written to
                // the shared HeaderTableName member, and that member is used in the FROM clause
                // below.
                HeaderTableName = cls_MAESTRA.GetHeaderTableName(m_BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // p is the visibility rule for Clientes and Recibos de Nómina rows, and s is
                    // the rule for Proveedores rows. Both are narrowed below and then OR-ed
                    // together.
                    string p = $"Maestra.{ "Origen" } IN ('Clientes','Recibos de Nómina')";
                    string s = $"Maestra.{ "Origen" } = 'Proveedores'";
                    //Region for Series filtering users

                    string cmdSQL;
                    // Returns 1 only when the aud_userserie block is active ('A') and the current
                    // user's initials have at least one Aud_UserSerie row with num_doc > 0.
                    // Otherwise it returns 0.
                    int usetserie = Convert.ToInt32(
                        SqlHelper.ExecuteScalar(
                            $"if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_userserie' and Estatus = 'A') and exists(select num_doc from Aud_UserSerie where AsignadoAUsuario = '{ QuoteSqlLiteral(gUsuario.Iniciales) }' and num_doc > 0) select 1; else select 0;"
                            , CONFIG.SystemConnectionString));
                    // When series filtering is active, Clientes and Recibos de Nómina rows are
                    // limited to series assigned to the user. Proveedores rows are not affected by
                    // this.
                    if (usetserie > 0)
                        p += $" and Maestra.{ "Serie" } in (select UserSerie.Serie from Aud_UserSerie UserSerie where UserSerie.AsignadoAusuario = '{ QuoteSqlLiteral(gUsuario.Iniciales) }' and UserSerie.num_doc > 0)";
                    

                    cmdSQL =
                        $"if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_usersucursal' and Estatus = 'A') and exists(select num_doc from Aud_UserSucursal where AsignadoAUsuario = '{ QuoteSqlLiteral(gUsuario.Iniciales) }' and num_doc > 0) select 1; else select 0;";

                    // The same two-part check for branch assignment. It runs against the system
                    // connection, while the final query runs against ConnectionString.
                    int usetsucursal = Convert.ToInt32(SqlHelper.ExecuteScalar(cmdSQL, CONFIG.SystemConnectionString));
                    if (usetsucursal > 0)
                        s += $" and Maestra.{ "Sucursal" } in (select UserSucursal.Sucursal from Aud_UserSucursal UserSucursal where UserSucursal.AsignadoAusuario = '{ QuoteSqlLiteral(gUsuario.Iniciales) }' and UserSucursal.num_doc > 0)";

                    // Any row whose Origen is neither of these values fails both branches. For
                    // example, with series filtering on and branch filtering off, all Proveedores
                    // rows pass, but Clientes rows pass only in the user's series.
                    string q2 = $" AND (({ s }) or ({ p }))";
                    // Replaces only a null or empty Origen. A list made only of separators still
                    // reaches QuoteSqlLiteralList and comes back empty.
                    if (string.IsNullOrEmpty(Origen)) Origen = "'Clientes','Proveedores','Recibos de Nómina'";
                    var stringBuilder = new System.Text.StringBuilder();
                    System.Text.StringBuilder stringBuilder2 = stringBuilder;
                    stringBuilder2.AppendLine($"SELECT { "Num_Doc" }, { "AgrupacionId" }, { "Anio" }, { "Cancelado" }, { "CanceladoContabilizado" },");
                    stringBuilder2.AppendLine($"{ "ClaveNomina" }, { "FechaFacturacion" }, { "FechaGeneracionPoliza" }, { "FechaPago" },");
                    stringBuilder2.AppendLine($"{ "FechaTimbrado" }, { "Folio" }, { "IdPDF" }, { "Informacion" }, { "IsValid" },");
                    // Foreign-currency amounts are multiplied by TipoCambio when that rate is
                    // positive (null counts as 0) and Moneda is neither MXN nor PESOS. For
                    // example, Iva 16 in USD at a rate of 17.5 returns 280. A null Moneda makes
                    // NOT IN unknown in SQL, so the amount is left as stored.
                    stringBuilder2.AppendLine($"case when isnull({ "TipoCambio" },0)>0 and ({ "Moneda" } Not in ('MXN')) and ({ "Moneda" } not in ('PESOS')) then { "Iva" }*{ "TipoCambio" } else { "Iva" } end as { "Iva" } , { "Mes" }, { "Moneda" }, { "Origen" }, { "PeriodicidadPago" },");
                    stringBuilder2.AppendLine($"{ "PolizaGenerada" }, { "RazonSocialEmisor" }, { "RazonSocialReceptor" }, { "RFCEmisor" }, { "RFCReceptor" },");
                    stringBuilder2.AppendLine($"{ "Serie" }, case when isnull({ "TipoCambio" },0)>0 and ({ "Moneda" } not in ('MXN')) and ({ "Moneda" } not in ('PESOS')) then { "Subtotal" }*{ "TipoCambio" } else { "Subtotal" } end as { "Subtotal" } , { "TipoComprobante" }, { "TipoCambio" }, { "TipoNomina" },");
                    stringBuilder2.AppendLine($"case when isnull({ "TipoCambio" },0)>0 and ({ "Moneda" } not in ('MXN')) and ({ "Moneda" } not in ('PESOS')) then { "Total" }*{ "TipoCambio" } else { "Total" } end as { "Total" } , { "UUID" },");
                    stringBuilder2.AppendLine($"{ "AcuseCancelado" },");
                    stringBuilder2.AppendLine($"{ "Descuento" },");
                    stringBuilder2.AppendLine($"{ "ISHPorcentaje" },");
                    stringBuilder2.AppendLine($"{ "ISHImporte" },");
                    stringBuilder2.AppendLine($"{ "Version" },");
                    stringBuilder2.AppendLine($"{ "FormaDePago" },");
                    stringBuilder2.AppendLine($"{ "MetodoDePago" }");
                    stringBuilder2.AppendLine($",{ "MontoPago" }");
                    // The Xml column is appended only on request. It is added as the last selected
                    // column.
                    if (IncludeXML)
                        stringBuilder2.AppendLine($",{ "Xml" }");
                    // Mes is quoted and Anio is compared as a quoted literal. The Origen list
                    // passes through QuoteSqlLiteralList before the visibility filter q2 is
                    // appended.
                    stringBuilder2.AppendLine($"FROM { HeaderTableName } Maestra WHERE (NUM_DOC > 0) AND (MES = '{ QuoteSqlLiteral(Mes) }') AND (ANIO = '{ Anio }') AND ({ "Origen" } IN ({ QuoteSqlLiteralList(Origen) })){ q2 }");
                    stringBuilder2 = null;
                    using (DataTable origen = SqlHelper.ExecuteDatatable(stringBuilder.ToString(), ConnectionString))
                    {
                        // An empty or null result yields null, not an empty list. Callers of this
                        // overload must check for null.
                        if (!(origen != null) || origen.Rows.Count <= 0)
                        {
                            return null;
                        }

                        var classList = new List<CLS_gMaestraInfo>();
                        foreach (DataRow row in origen.Rows)
                        {
                            // Each row becomes an entity through GetEntityObjects(row) before the
                            // using block disposes the DataTable.
                            classList.Add(GetEntityObjects(row));
                        }

                        return classList;
                    }
                }
            }
            catch (Exception ex)
            {
                // Records the error in the Visual Basic runtime's Err state. The rethrow then
                // creates a plain Exception that keeps only the message, not the original type,
                // stack or inner exception.
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                throw new Exception(ex2.Message);
            }

            // Reached only when no header table name was found.
            return null;
        }

        /// <summary>
        /// Works like the first overload, but every column name comes from FieldName.
        /// TipoComprobante is lowercased, amounts are returned unconverted, and an empty list is
        /// returned when nothing matches. A null Origen is not replaced by the defaults here.
        /// </summary>
        public List<CLS_gMaestraInfo> GetEntityObjectsbyMesAño(string Mes, int Anio, bool IncludeXML, CLS_gMaestraInfo.FieldNames FieldName, string Origen = "'Clientes','Proveedores','Recibos de Nómina'")
        {
            try
            {
                var cls_MAESTRA = new CLS_MAESTRA
                {
                    ConnectionString = m_ConnectionString
                };
                // Uses BookName, whereas the first overload uses m_BookName.
                HeaderTableName = cls_MAESTRA.GetHeaderTableName(BookName);
                string headerTableName = cls_MAESTRA.GetHeaderTableName("gComprobanteSATENC");
                string headerTableName2 = cls_MAESTRA.GetHeaderTableName("gRecibosSAT");
                var stringBuilder = new System.Text.StringBuilder();
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    string p = $"Maestra.{ FieldName.Origen } IN ('Clientes','Recibos de Nómina')";
                    string s = $"Maestra.{ FieldName.Origen } = 'Proveedores'";
                    //Region for Series filtering users
                    string cmdSQL;

                    int usetserie = Convert.ToInt32(
                    SqlHelper.ExecuteScalar(
                        $"if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_userserie' and Estatus = 'A') and exists(select num_doc from Aud_UserSerie where AsignadoAUsuario = '{ QuoteSqlLiteral(gUsuario.Iniciales) }' and num_doc > 0) select 1; else select 0;"
                        , CONFIG.SystemConnectionString));
                    if (usetserie > 0)
                        p += $" and Maestra.{ FieldName.Serie } in (select UserSerie.Serie from Aud_UserSerie UserSerie where UserSerie.AsignadoAusuario = '{ QuoteSqlLiteral(gUsuario.Iniciales) }' and UserSerie.num_doc > 0)";
                    // When the folio column is FolioSAT (compared case-insensitively), the branch
                    // check is skipped entirely. In that case Proveedores rows are not limited by
                    // branch.
                    if (string.Compare(FieldName.Folio, "FolioSAT", ignoreCase: true) != 0)
                    {
                        cmdSQL =
                        $"if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_usersucursal' and Estatus = 'A') and exists(select num_doc from Aud_UserSucursal where AsignadoAUsuario = '{ QuoteSqlLiteral(gUsuario.Iniciales) }' and num_doc > 0) select 1; else select 0;";

                        int usetsucursal = Convert.ToInt32(SqlHelper.ExecuteScalar(cmdSQL, CONFIG.SystemConnectionString));
                        if (usetsucursal > 0)
                            s += $" and Maestra.{ FieldName.Sucursal } in (select UserSucursal.Sucursal from Aud_UserSucursal UserSucursal where UserSucursal.AsignadoAusuario = '{ QuoteSqlLiteral(gUsuario.Iniciales) }' and UserSucursal.num_doc > 0)";
                    }

                    string q2 = $" AND (({ s }) or ({ p }))";
                    System.Text.StringBuilder stringBuilder2 = stringBuilder;
                    stringBuilder2.AppendLine($"SELECT { FieldName.ID }, { FieldName.AgrupacionId }, { FieldName.Año }, { FieldName.Cancelado }, { FieldName.CanceladoContabilizado },");
                    stringBuilder2.AppendLine($"{ FieldName.ClaveNomina }, { FieldName.FechaFacturacion }, { FieldName.FechaGeneracionPoliza }, { FieldName.FechaPago },");
                    stringBuilder2.AppendLine($"{ FieldName.FechaTimbrado }, { FieldName.Folio }, { FieldName.IdPDF }, { FieldName.Informacion }, { FieldName.IsValid },");
                    stringBuilder2.AppendLine($"{ FieldName.Iva }, { FieldName.Mes }, { FieldName.Moneda }, { FieldName.Origen }, { FieldName.PeriodicidadPago },");
                    stringBuilder2.AppendLine($"{ FieldName.PolizaGenerada }, { FieldName.RazonSocialEmisor }, { FieldName.RazonSocialReceptor }, { FieldName.RFCEmisor }, { FieldName.RFCReceptor },");
                    // LOWER keeps the column alias equal to the field name, so GetEntityObjects
                    // can still read it by FieldName.TipoComprobante.
                    stringBuilder2.AppendLine($"{ FieldName.Serie }, { FieldName.Subtotal }, LOWER({ FieldName.TipoComprobante }) AS { FieldName.TipoComprobante }, { FieldName.TipoDeCambio }, { FieldName.TipoNomina },");
                    stringBuilder2.AppendLine($"{ FieldName.Total }, { FieldName.uuid },");
                    stringBuilder2.AppendLine($"{ FieldName.AcuseCancelado },");
                    stringBuilder2.AppendLine($"{ FieldName.Descuento },");
                    stringBuilder2.AppendLine($"{ FieldName.ISHPorcentaje },{ FieldName.ISHImporte },");
                    stringBuilder2.AppendLine($"{ FieldName.VersionCFDI },");
                    stringBuilder2.AppendLine($"{FieldName.FormaDePago},");
                    stringBuilder2.AppendLine($"{FieldName.MetodoDePago}");
                    stringBuilder2.AppendLine($",{FieldName.MontoPago}");
                    if (IncludeXML)
                        stringBuilder2.AppendLine($",{ FieldName.XML }");

                    // The year and month columns come from FieldName. NUM_DOC stays a fixed column
                    // name.
                    stringBuilder2.AppendLine($"FROM { HeaderTableName } Maestra WHERE (NUM_DOC > 0) AND ({FieldName.Año} = '{ Anio }') AND ({FieldName.Mes} = '{ QuoteSqlLiteral(Mes) }') AND ({FieldName.Origen} IN ({ QuoteSqlLiteralList(Origen) })){ q2 }");

                    stringBuilder2 = null;
                    // Passes 900 as a third argument, where the first overload passes none.
                    using (DataTable origen = SqlHelper.ExecuteDatatable(stringBuilder.ToString(), ConnectionString, 900))
                    {
                        if (origen != null && origen.Rows.Count > 0)
                        {
                            var classList = new List<CLS_gMaestraInfo>();
                            foreach (DataRow row in origen.Rows)
                            {
                                classList.Add(GetEntityObjects(row, FieldName));
                            }

                            return classList;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                throw new Exception(ex2.Message);
            }

            // Covers both a missing header table and an empty result, so this overload never
            // returns null.
            return new List<CLS_gMaestraInfo>();
        }

        public List<CLS_gMaestraInfo> GetEntityObjectsbyMesAñoNewSP(
			string Mes,
			int Anio,
			bool IncludeXML,
			string USUARIO, // pUsuario
            DateTime pFrom,
            DateTime pTo,
            bool pPorFechas,
            int pPagina,
            int pRows,
            string Origen, // pOrigen
            List<int> AgrupacionIdList,
            bool IsCancelledVisible,
            ref CLS_BackgroundCallBack BackgroundCallBack ,
            string pRFCReceptor
            ,            string pRFCEmisor
            ,            string pUUID
        )
        {
            try
            {
                CLS_MAESTRA cLS_ = new CLS_MAESTRA
                {
                    ConnectionString = m_ConnectionString
                };


                HeaderTableName = cLS_.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {

                    DataTable dtOrigen = new DataTable();
                    dtOrigen.Columns.Add("origen");
                    // A null Origen throws at Split. That error is caught and rethrown below as a
                    // plain Exception.
                    string[] ArrayOrigen = Origen.Split(new char[] { ',' });

                    foreach (string item in ArrayOrigen)
                    {
                        if (!string.IsNullOrWhiteSpace(item))
                        {
                            DataRow dr = dtOrigen.NewRow();
                            // All quotes are stripped and items are not trimmed. For example,
                            // "'Clientes', 'Proveedores'" yields "Clientes" and " Proveedores",
                            // with the leading space kept.
                            dr["origen"] = item.Replace("'", String.Empty);
                            dtOrigen.Rows.Add(dr);
                        }

                    }

                    var dtAgrup = new DataTable();
                    dtAgrup.Columns.Add("AGRUPACIONIDSAT");

                    // Every id is added, because the text of an int is never blank. An empty list
                    // sends a table with no rows.
                    foreach (var item in AgrupacionIdList)
                    {
                        if (!string.IsNullOrWhiteSpace(item.ToString()))
                        {
                            DataRow dr = dtAgrup.NewRow();
                            dr["AGRUPACIONIDSAT"] = item;
                            dtAgrup.Rows.Add(dr);
                        }

                    }


                    // Procedimiento almacenado
                    Hashtable sqlParameters = new Hashtable
                    {
                        { "@ANIO", Anio },
                        { "@MES", Mes },
                        { "@INCLUDEXML",  IncludeXML ? 1 : 0},
                        { "@USUARIO", USUARIO },
                        { "@pFrom", pFrom },
                        { "@pTo",pTo },
                        { "@pPorFechas",pPorFechas ? 1 : 0 },
                        { "@pPagina",pPagina },
                        { "@pRows",pRows },
                        { "@pOrigen",dtOrigen },
                        { "@pAgrupacionId",dtAgrup },
                        { "@pINCLUDECancelled", IsCancelledVisible ? 1 : 0   },
                        { "@pRFCCliente", pRFCReceptor },
                        { "@pRFCProveedor", pRFCEmisor },     // pRFCEmisor
                        { "@pUUID", pUUID }              // pUUID
                    };
                    // Booleans travel as 1 or 0. Both DataTables are passed as parameter values in
                    // the same Hashtable, and 9999 is passed as the last argument.
                    DataTable dataTableFromStoredProcedure = SqlHelper.GetTableFromStoredProcedure("usp_RPT_GUARDATA_GET_COMPROBANTES_AltoVolumen", sqlParameters, CONFIG.SystemConnectionString, 9999);


                    if (dataTableFromStoredProcedure != null && dataTableFromStoredProcedure.Rows.Count > 0)
                    {
                        var classList = new List<CLS_gMaestraInfo>();
                        foreach (DataRow row in dataTableFromStoredProcedure.Rows)
                        {
                            // Converts each row with FieldName, so the procedure's result columns
                            // must carry the names that FieldName supplies.
                            classList.Add(GetEntityObjects(row, FieldName));
                        }

                        return classList;
                    }

                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                throw new Exception(ex2.Message);
            }

            // Reached when no header table was found or the procedure returned no rows.
            return new List<CLS_gMaestraInfo>();
        }

        /// <summary>
        /// Runs the same query as the FieldName overload, capped at TOP 1000 rows, and returns the
        /// DataTable itself. The caller owns the table, and it is null when nothing matches.
        /// </summary>
        public DataTable GetEntityObjectsbyMesAño2dt(string Mes, int Anio, bool IncludeXML, CLS_gMaestraInfo.FieldNames FieldName, string Origen = "'Clientes','Proveedores','Recibos de Nómina'")
        {
            try
            {
                var cls_MAESTRA = new CLS_MAESTRA
                {
                    ConnectionString = m_ConnectionString
                };
                HeaderTableName = cls_MAESTRA.GetHeaderTableName(BookName);
                cls_MAESTRA.GetHeaderTableName("gComprobanteSATENC");
                cls_MAESTRA.GetHeaderTableName("gRecibosSAT");
                var stringBuilder = new System.Text.StringBuilder();
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    string p = $"Maestra.{ FieldName.Origen } IN ('Clientes','Recibos de Nómina')";
                    string s = $"Maestra.{ FieldName.Origen } = 'Proveedores'";
                    //Region for Series filtering users
                    int usetserie = Convert.ToInt32(
                    SqlHelper.ExecuteScalar(
                        $"if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_userserie' and Estatus = 'A') and exists(select num_doc from Aud_UserSerie where AsignadoAUsuario = '{ QuoteSqlLiteral(gUsuario.Iniciales) }' and num_doc > 0) select 1; else select 0;"
                        , CONFIG.SystemConnectionString));

                    if (usetserie > 0)
                        p += $" and Maestra.{ FieldName.Serie } in (select UserSerie.Serie from Aud_UserSerie UserSerie where UserSerie.AsignadoAusuario = '{ QuoteSqlLiteral(gUsuario.Iniciales) }' and UserSerie.num_doc > 0)";
                    if (string.Compare(FieldName.Folio, "FolioSAT", ignoreCase: true) != 0)
                    {
                        int usetsucursal = Convert.ToInt32(
                        SqlHelper.ExecuteScalar(
                            $"if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_usersucursal' and Estatus = 'A') and exists(select num_doc from Aud_UserSucursal where AsignadoAUsuario = '{ QuoteSqlLiteral(gUsuario.Iniciales) }' and num_doc > 0) select 1; else select 0;"
                            , CONFIG.SystemConnectionString));

                        if (usetsucursal > 0)
                            s += $" and Maestra.{ FieldName.Sucursal } in (select UserSucursal.Sucursal from Aud_UserSucursal UserSucursal where UserSucursal.AsignadoAusuario = '{ QuoteSqlLiteral(gUsuario.Iniciales) }' and UserSucursal.num_doc > 0)";
                    }

                    string q2 = $" AND (({ s }) or ({ p }))";
                    System.Text.StringBuilder stringBuilder2 = stringBuilder;
                    stringBuilder2.AppendLine($"SELECT TOP 1000 { FieldName.ID }, { FieldName.AgrupacionId }, { FieldName.Año }, { FieldName.Cancelado }, { FieldName.CanceladoContabilizado },");
                    stringBuilder2.AppendLine($"{ FieldName.ClaveNomina }, { FieldName.FechaFacturacion }, { FieldName.FechaGeneracionPoliza }, { FieldName.FechaPago },");
                    stringBuilder2.AppendLine($"{ FieldName.FechaTimbrado }, { FieldName.Folio }, { FieldName.IdPDF }, { FieldName.Informacion }, { FieldName.IsValid },");
                    stringBuilder2.AppendLine($"{ FieldName.Iva }, { FieldName.Mes }, { FieldName.Moneda }, { FieldName.Origen }, { FieldName.PeriodicidadPago },");
                    stringBuilder2.AppendLine($"{ FieldName.PolizaGenerada }, { FieldName.RazonSocialEmisor }, { FieldName.RazonSocialReceptor }, { FieldName.RFCEmisor }, { FieldName.RFCReceptor },");
                    stringBuilder2.AppendLine($"{ FieldName.Serie }, { FieldName.Subtotal }, LOWER({ FieldName.TipoComprobante }) AS { FieldName.TipoComprobante }, { FieldName.TipoDeCambio }, { FieldName.TipoNomina },");
                    stringBuilder2.AppendLine($"{ FieldName.Total }, { FieldName.uuid },");
                    stringBuilder2.AppendLine($"{ FieldName.AcuseCancelado },");
                    stringBuilder2.AppendLine($"{ FieldName.Descuento },");
                    stringBuilder2.AppendLine($"{ FieldName.ISHPorcentaje },{ FieldName.ISHImporte },");
                    stringBuilder2.AppendLine($"{ FieldName.VersionCFDI },");
                    stringBuilder2.AppendLine($"{FieldName.FormaDePago},");
                    stringBuilder2.AppendLine($"{FieldName.MetodoDePago}");
                    stringBuilder2.AppendLine($",{FieldName.MontoPago}");
                    if (IncludeXML)
                        stringBuilder2.AppendLine($",{ FieldName.XML }");

                    stringBuilder2.AppendLine($"FROM { HeaderTableName } Maestra WHERE (NUM_DOC > 0) AND ({FieldName.Año} = '{ Anio }') AND ({FieldName.Mes} = '{ QuoteSqlLiteral(Mes) }') AND ({FieldName.Origen} IN ({ QuoteSqlLiteralList(Origen) })){ q2 }");

                    stringBuilder2 = null;
                    // This table is not wrapped in using, because it is handed back to the caller.
                    DataTable origen = SqlHelper.ExecuteDatatable(stringBuilder.ToString(), ConnectionString, 900);
                    if (origen != null && origen.Rows.Count > 0)
                    {
                        return origen;
                    }
                    // An empty result gives null here, unlike the list-returning FieldName
                    // overload, which returns an empty list.
                    return null;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                throw new Exception(ex2.Message);
            }

            // Reached only when the book has no header table name.
            return null;

        }

    }
}
