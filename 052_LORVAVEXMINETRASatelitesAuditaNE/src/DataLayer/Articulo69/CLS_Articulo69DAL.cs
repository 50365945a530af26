/*
 * Reads, writes and refreshes the article 69 and 69-B blacklist data in the invoicing database by
 * building T-SQL text and running it through SqlHelper. Most query methods resolve a book's
 * physical table with CLS_MAESTRA.GetHeaderTableName and store it in the shared HeaderTableName
 * field. They read only rows with NUM_DOC above zero, because deletes negate NUM_DOC instead of
 * removing rows. LoadBlacklistIndividual drives the refresh: it downloads the CSV lists, archives
 * them, bulk-copies each one into a staging table while filling the Dt_Totales and Dt_Pruebas
 * summaries, and then runs a merge script. EnviarResultadosDescargas later turns those summaries
 * into an HTML e-mail, so both calls must be made on the same instance and in that order.
 */
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.CoreREC.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer.SecInstallationValidations;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.RevisionMateriales;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using Newtonsoft.Json;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using System.Net;
using System.Reflection;
using System.Security;
using System.Text;
using System.Web.Configuration;
using ERROR = LORVAVEX.EVRERA.BusinessLayer.CLS_Excel;
using Eb = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using Eb1 = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using General = LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using PC = LORVAVEX.EVRERA.GLOBAL;
using Procnasa = LORVAVEX.EVRERA.DataAccess;
using EO = LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69
{
    /// <summary>
    /// Instances hold mutable state. HeaderTableName and HeaderTableNamegMaestra are overwritten by
    /// nearly every query method, and the DataTables and counters are filled during a blacklist
    /// refresh. One instance therefore serves one sequence of calls.
    /// </summary>
    public class CLS_Articulo69DAL
    {
        #region Propiedades
        /// <summary>
        /// Chooses which origin's RFCs GetRelatedInvoicesCallBack starts from. The method receives
        /// it as an int and casts it, so All is 0, Suppliers is 1 and Clients is 2, following the
        /// default enum numbering.
        /// </summary>
        public enum OriginType
        {
            /// <summary>
            /// Both 'Proveedores' and 'Clientes' origin rows.
            /// </summary>
            All,
            /// <summary>
            /// Only rows whose Origen is 'Proveedores'.
            /// </summary>
            Suppliers,
            /// <summary>
            /// Only rows whose Origen is 'Clientes'.
            /// </summary>
            Clients
        }

        /// <summary>
        /// Book key resolved through GetHeaderTableName for the main article 69 list.
        /// ActualizacionNuevosEstatus also uses this text directly as a table name, and several
        /// list queries name the RFCArticulo69 table literally.
        /// </summary>
        public const string BookName = "RFCArticulo69";
        /// <summary>
        /// Book key used by GetRelatedInvoicesCallBack whenever CurrentArticle is not 0.
        /// </summary>
        public const string BookName2 = "RFCArticulo69B";
        public const string BookNamegMaestra = "gMaestra";
        /// <summary>
        /// Last physical table name resolved for BookName, BookName2 or a branch database's book.
        /// Most methods overwrite it, so it is only meaningful right after the method that set it.
        /// </summary>
        string HeaderTableName = string.Empty;
        /// <summary>
        /// Resolved table for BookNamegMaestra, set by GetRelatedinvoicesScript and
        /// GetRelatedInvoicesCallBack before their scripts are built.
        /// </summary>
        string HeaderTableNamegMaestra = string.Empty;
        /// <summary>
        /// Connection used by almost every query and by BulkIns. The branch methods take their own
        /// connection string instead.
        /// </summary>
        public string ConnectionString { get; set; }

        /// <summary>
        /// Running sum of parsed rows across every ProcessFiles call on this instance. It is never
        /// reset.
        /// </summary>
        int Totales69;
        /// <summary>
        /// Holds the last 69B staging table that ProcessFiles built.
        /// </summary>
        DataTable dt_lista69b = new DataTable();
        /// <summary>
        /// Per-file summary rows (row counts and column comparison) added by ProcessFiles and
        /// rendered by EnviarResultadosDescargas. Its columns are defined by EstructuraResult69B.
        /// </summary>
        DataTable Dt_Totales = new DataTable();
        /// <summary>
        /// One randomly sampled RFC per non-empty file, used for the verification table in the
        /// results mail. Its columns are defined by EstructuraTablaPruebas.
        /// </summary>
        DataTable Dt_Pruebas = new DataTable();
        DataTable Dt_TMP;
        /// <summary>
        /// Set by LoadBlacklistIndividual from the 69-B catalogue page before ProcessFiles runs.
        /// ProcessFiles stamps it into FHA_CAMBIO_SAT of every 69B row.
        /// </summary>
        string FechaPublicacionSAT_69B = string.Empty;
        /// <summary>
        /// Set the same way from the article 69 catalogue page and stamped into FHA_CAMBIO_SAT of
        /// article 69 rows.
        /// </summary>
        string FechaPublicacionSAT_69 = string.Empty;
        /// <summary>
        /// Staging table name of the last 69B file processed.
        /// </summary>
        string BookNameLista69B = "";
        /// <summary>
        /// Text cut from the first line of each 69B CSV and stamped into FHA_CAMBIO_DOC. It is
        /// replaced for every 69B file.
        /// </summary>
        string FechaPublicacionDOC_69B = string.Empty;
        /// <summary>
        /// Download URLs and paths copied from application settings. LoadConfigLN loads it during
        /// the first download, and VerificarFechaActualizaionSAT and EnviarResultadosDescargas read
        /// it afterwards, so both depend on a prior download on this instance.
        /// </summary>
        CLS_ConfigListasNegrasInfo ConfigLN;
        private SplashScreenManager splash;
        #endregion

        /// <summary>
        /// Takes the global system connection string when one is configured. Otherwise
        /// ConnectionString stays null and must be assigned before any query.
        /// </summary>
        public CLS_Articulo69DAL()
        {
            if (string.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
                return;

            ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
        }

        /// <summary>
        /// Doubles single quotes so a value can sit inside a T-SQL string literal; for example,
        /// O'HARA becomes O''HARA. Null is returned as null, which String.Format and interpolation
        /// render as empty text.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Turns a comma-separated list into quoted T-SQL literals for an IN clause. Each item is
        /// trimmed, one pair of surrounding quotes is stripped and its doubled quotes undone, and
        /// the item is then escaped and quoted again, so input that was already quoted is not
        /// quoted twice. Example: A, 'B','O''C' becomes 'A','B','O''C'. Null or empty input is
        /// returned unchanged, and a comma inside an item always splits it.
        /// </summary>
        private static string ToSqlInList(string values)
        {
            if (string.IsNullOrEmpty(values))
                return values;

            var items = values.Split(',')
                .Select(v => v.Trim())
                .Select(v => v.Length >= 2 && v.StartsWith("'") && v.EndsWith("'") ? v.Substring(1, v.Length - 2).Replace("''", "'") : v);
            return string.Join(",", items.Select(v => "'" + EscapeSql(v) + "'"));
        }

        /// <summary>
        /// Wraps a name in square brackets and doubles any closing bracket, so a caller-chosen
        /// column name is read as one identifier. For example, Fecha]X becomes [Fecha]]X] and null
        /// becomes [].
        /// </summary>
        private static string QuoteSqlIdentifier(string name)
        {
            return "[" + (name ?? string.Empty).Replace("]", "]]") + "]";
        }

        /// <summary>
        /// Delegates to CLS_SupplierDAL.GetAll. Any failure is wrapped in a new exception whose
        /// message names this method; the original stack trace is not kept.
        /// </summary>
        public List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo> GetSuppliers()
        {
            try
            {
                CLS_SupplierDAL suppliersDAO = new CLS_SupplierDAL();
                return suppliersDAO.GetAll();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_Articulo69DAL.GetSuppliers: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Runs the related-invoice script for all RFCs on the ConnectionString property.
        /// </summary>
        public DataTable GetRelatedInvoices()
        {
            try
            {
                string Query = GetRelatedinvoicesScript("");
                // The full script is appended to the event log with the user's login in front, and
                // also written to Traza2.txt before it runs, so the text of a failing script can
                // be inspected afterwards.
                WriteToBitacora(Query);
                CLS_FileAccess.WriteTextFile("Traza2.txt", Query);

                return SqlHelper.ExecuteDatatable(Query, ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_Articulo69DAL.GetRelatedInvoices: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Runs the same script restricted to one RFC. It executes on the global system connection
        /// string instead of the ConnectionString property and passes 999 as an extra argument to
        /// ExecuteDatatable. The book names inside the script are still resolved through
        /// ConnectionString.
        /// </summary>
        public DataTable GetRelatedInvoicesByRFC(string RFC)
        {
            try
            {
                return SqlHelper.ExecuteDatatable(GetRelatedinvoicesScript(RFC).ToString(), PC.CONFIG.SystemConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_Articulo69DAL.GetRelatedInvoicesByRFC: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds, without running it, one T-SQL batch that finds every invoice linked to an RFC in
        /// the article 69 book. It searches both gMaestraSAT and the guardata master table and
        /// returns one row per invoice. An empty RFC means no filter. Supplier RFCs are matched
        /// against the invoice emitter and client RFCs against the receiver. The batch creates
        /// fixed temp table names and drops them at the end, so the same session can run it again.
        /// </summary>
        public string GetRelatedinvoicesScript(string RFC)
        {
            CLS_MAESTRA mtoClnt = new CLS_MAESTRA { ConnectionString = ConnectionString };

            // Also updates the shared HeaderTableName field. Only the guardata table is checked
            // below for having resolved.
            HeaderTableName = mtoClnt.GetHeaderTableName(BookName);
            HeaderTableNamegMaestra = mtoClnt.GetHeaderTableName(BookNamegMaestra);

            // The guardata table is required because its name replaces the @gMaestra marker at the
            // end.
            if (string.IsNullOrEmpty(HeaderTableNamegMaestra))
                throw new Exception(string.Format("No encontré la tabla del book [{0}]", BookNamegMaestra));

            // The RFC is escaped and appended to both step 1 selects, so only that RFC's invoices
            // flow through the later steps.
            string RFCWhere = !string.IsNullOrEmpty(RFC) ? $"and rfc = '{EscapeSql(RFC)}'" : "";

            StringBuilder Query = new StringBuilder();
            Query.AppendLine("--Paso 1.Poner en tablas temporales a todos los rfcs encotrados en el artículo 69");
            Query.AppendLine(string.Format("select distinct rfc into #rfcsproveedores from {0} where num_doc>0 and Origen = 'Proveedores' {1}", HeaderTableName, RFCWhere));
            Query.AppendLine(string.Format("select distinct rfc into #rfcsclientes from {0} where num_doc>0 and Origen = 'Clientes' {1}", HeaderTableName, RFCWhere));
            Query.AppendLine("");
            Query.AppendLine("--Paso 2.Poner en una tabla temporal los num_docs de las facturas de auditanet relacionadas a los rfcs encontrados");
            // Supplier-origin book RFCs are joined on the emitter column and client-origin RFCs on
            // the receiver column. Both kinds go into the same #fact_auditanet table.
            Query.AppendLine("select r.RFC, GMS.NUM_DOC into #fact_auditanet from #rfcsproveedores r inner join gMaestraSAT GMS on r.RFC = GMS.RFCEmisorSAT where GMS.NUM_DOC>0 and GMS.OrigenSAT='Proveedores'");
            Query.AppendLine("insert into #fact_auditanet select r.RFC, GMS.NUM_DOC from #rfcsclientes r inner join gMaestraSAT GMS on r.RFC = GMS.RFCReceptorSAT where GMS.NUM_DOC>0 and GMS.OrigenSAT='Clientes'");
            Query.AppendLine("");

            Query.AppendLine("--Paso 3.Poner en una tabla temporal los num_docs de las facturas de guardata relacionadas a los rfcs encontrados");
            // @gMaestra is only a text marker, not a T-SQL variable; the final Replace swaps it
            // for the resolved table name.
            Query.AppendLine("select r.RFC, GM.NUM_DOC into #fact_guardata from #rfcsproveedores r inner join @gMaestra GM on r.RFC = GM.RFCEmisor where GM.NUM_DOC>0 and GM.Origen='Proveedores'");
            Query.AppendLine("insert into #fact_guardata select r.RFC, GM.NUM_DOC from #rfcsclientes r inner join @gMaestra GM on r.RFC = GM.RFCReceptor where GM.NUM_DOC>0 and GM.Origen='Clientes'");
            Query.AppendLine("");

            Query.AppendLine("--Paso 4.Guardar en una tabla temporal todos los datos de las facturas encontradas en auditanet");
            // This first SELECT INTO fixes the column list, names and types of #auditanet.
            // IsAuditaNet starts at 1, IsGuardata at 0, and Marcar is always created as 0.
            Query.AppendLine("select cast((1) as bit) as IsAuditaNet, cast((0) as bit) as IsGuardata, GMS.NUM_DOC, SerieSAT, FolioSAT, FechaFacturacionSAT, FechaTimbradoSAT, case OrigenSAT when 'Proveedores' then RFCEmisorSAT else RFCReceptorSAT end as RFC, case OrigenSAT when 'Proveedores' then RazonSocialEmisorSAT else RazonSocialReceptorSAT end as RazonSocialEmisorSAT,UUIDSAT,DescuentoSAT,");
            // Signed amount in pesos. Income ('ingreso') stays positive and every other voucher
            // type is negated. The total is multiplied by the exchange rate unless the currency is
            // MXN or the rate is null or zero. Example: a non-income voucher of 100 USD at rate 20
            // gives -2000, and an income of 100 MXN gives 100.
            Query.AppendLine("case when TipoComprobanteSAT = 'ingreso' then case when MonedaSAT = 'MXN' or isnull(TipoCambioSAT,0)= 0 then TotalSAT else TotalSAT* TipoCambioSAT end  else case when MonedaSAT = 'MXN'or isnull(TipoCambioSAT,0)= 0 then TotalSAT *-1 else TotalSAT* TipoCambioSAT *-1 end end as TotalSAT,");
            Query.AppendLine("MonedaSAT,VersionSAT,FormaDePagoSAT,MetodoDePagoSAT, cast((0) as bit) as Marcar,OrigenSAT AS Origen, convert(bit, CanceladoSAT) as Cancelado, case when TipoComprobanteSAT='ingreso' then 'Factura' when TipoComprobanteSAT = 'pago' then 'Pago' when TipoComprobanteSAT = 'traslado' then 'Traslado' else  'Nota de Crédito' end as TipoComprobante");
            Query.AppendLine("into #auditanet");
            Query.AppendLine("from #fact_auditanet fa inner join gMaestraSAT GMS on fa.NUM_DOC = GMS.NUM_DOC");

            Query.AppendLine("");
            Query.AppendLine("--Paso 5.Guardar en una tabla temporal todos los datos de las facturas encontradas en guardata");
            // Mirrors step 4 column for column. Step 6 inserts these rows with select g.*, which
            // matches columns by position, so both selects must keep the same column count and
            // order. The aliases here do not rename anything in the result.
            Query.AppendLine("select cast((0) as bit) as IsAuditaNet, cast((1) as bit) as IsGuardata, GM.NUM_DOC, Serie as SerieSAT, Folio as FolioSAT, FechaFacturacion as FechaFacturacionSAT, FechaTimbrado as FechaTimbradoSAT, case Origen when 'Proveedores' then RFCEmisor else RFCReceptor end as RFC, case Origen when 'Proveedores' then RazonSocialEmisor else RazonSocialReceptor end as RazonSocialReceptorSAT,UUID as UUIDSAT, Descuento as DescuentoSAT,");
            Query.AppendLine("case when TipoComprobante = 'ingreso' then case when Moneda = 'MXN' or isnull(TipoCambio,0)= 0 then Total else Total* TipoCambio end  else case when Moneda = 'MXN'or isnull(TipoCambio,0)= 0 then Total *-1 else Total* TipoCambio *-1 end end as TotalSAT,");
            Query.AppendLine("Moneda, Version, FormaDePago, MetodoDePago, cast((0) as bit) as Marcar, GM.Origen AS Origen, Convert(bit, Cancelado) as Cancelado, case when TipoComprobante='ingreso' then 'Factura' when TipoComprobante = 'pago' then 'Pago' when TipoComprobante = 'traslado' then 'Traslado' else  'Nota de Crédito' end as TipoComprobante");
            Query.AppendLine("into #guardata");
            Query.AppendLine("from #fact_guardata fg inner join @gMaestra GM on fg.num_doc = GM.num_doc");

            Query.AppendLine("");
            Query.AppendLine("--Paso 5.5 Actualiza los registros que si están en auditanet  también en guardata...");
            // Flags the AuditaNet rows whose UUID also appears in guardata, so such an invoice is
            // reported once with both flags set.
            Query.AppendLine("update #auditanet set IsGuardata = 1 from #guardata where #auditanet.UUIDSAT = #guardata.UUIDSAT;");
            Query.AppendLine("");
            Query.AppendLine("--Paso 6.Agregar a la tabla temporal de auditanet, los datos de las facturas que se encuentran solo en guardata");
            // Anti-join on UUID: only guardata rows with no matching AuditaNet UUID are added.
            // Example: UUIDs A and B in AuditaNet plus B and C in guardata give A, B with both
            // flags, and C as guardata only.
            Query.AppendLine("insert into #auditanet select g.* from #guardata g left outer join #auditanet a  on g.UUIDSAT = a.UUIDSAT where a.UUIDSAT is null");

            Query.AppendLine("");
            Query.AppendLine("--Paso 7.Obtener todos los datos de la tabla temporal #auditanet");
            // This is the only result set returned to the caller.
            Query.AppendLine("select *from #auditanet	--2057835");
            Query.AppendLine("");
            Query.AppendLine("--Paso 8.Eliminar las tablas temporales");
            // The temp tables are dropped in the same batch so that a later run on the same
            // session does not fail on a table that already exists.
            Query.AppendLine("drop table #rfcsproveedores");
            Query.AppendLine("drop table #rfcsclientes");
            Query.AppendLine("drop table #fact_auditanet");
            Query.AppendLine("drop table #fact_guardata");
            Query.AppendLine("drop table #auditanet");
            Query.AppendLine("drop table #guardata");


            // Replace acts on the whole text, so any other occurrence of @gMaestra would be
            // substituted as well.
            return Query.ToString().Replace("@gMaestra", HeaderTableNamegMaestra);
        }


        /// <summary>
        /// Variant of the related-invoice batch that starts from a single temp RFC list filtered by
        /// origin. CurrentArticle 0 selects BookName and any other value selects BookName2, and
        /// JustNew keeps only RFCs added today. Unlike GetRelatedinvoicesScript, it does not flag
        /// AuditaNet rows that are also in guardata and returns no TipoComprobante column. The
        /// script is logged and then executed on ConnectionString.
        /// </summary>
        public DataTable GetRelatedInvoicesCallBack(int CurrentArticle, int Origin, bool JustNew = false)
        {
            // This local hides the HeaderTableName field, so the method leaves the field as it
            // was. It does overwrite HeaderTableNamegMaestra.
            string HeaderTableName = string.Empty;
            string HeaderCondonadosMultas = string.Empty;
            string HeaderCondonadosConcursoMercantil = string.Empty;
            string HeaderCondonadosRecargos = string.Empty;
            string HeaderCondonadosDecreto = string.Empty;
            string HeaderTableName2 = string.Empty;
            try
            {
                StringBuilder SqlCodeScript = new StringBuilder();
                CLS_MAESTRA mtoClnt = new CLS_MAESTRA { ConnectionString = ConnectionString };
                // The name is concatenated directly into the step 3 and step 5 joins.
                HeaderTableNamegMaestra = mtoClnt.GetHeaderTableName(BookNamegMaestra);
                HeaderTableName = CurrentArticle == 0 ? mtoClnt.GetHeaderTableName(BookName) : mtoClnt.GetHeaderTableName(BookName2);
                string WhereCondonados = CurrentArticle == 0 ? string.Empty : string.Empty;
                string MsgGral = string.Empty;

                SqlCodeScript.AppendLine("");
                SqlCodeScript.AppendLine("--Paso 1.Poner en tablas temporales a todos los rfcs encotrados en el artículo 69");
                // Origin values outside 0 to 2 match no case, so #tmpRFC is never created and the
                // later statements that read it fail.
                switch ((OriginType)Origin)
                {
                    case OriginType.All:
                        SqlCodeScript.AppendLine(string.Format("select distinct rfc into #tmpRFC from {0} where num_doc>0 and Origen in('Proveedores','Clientes')", HeaderTableName));
                        break;
                    case OriginType.Suppliers:
                        SqlCodeScript.AppendLine(string.Format("select distinct rfc into #tmpRFC from {0} where num_doc>0 and Origen = 'Proveedores'", HeaderTableName));
                        break;
                    case OriginType.Clients:
                        SqlCodeScript.AppendLine(string.Format("select distinct rfc into #tmpRFC from {0} where num_doc>0 and Origen = 'Clientes'", HeaderTableName));
                        break;
                }

                // The appended text continues the step 1 SELECT on the next line and adds a
                // condition that FHA_ALTA falls on today. It has to stay immediately after the
                // switch.
                if (JustNew)
                {
                    SqlCodeScript.AppendLine($" AND CAST(FHA_ALTA AS DATE)= CAST(GETDATE() AS DATE);");
                }

                // Every RFC in #tmpRFC is tried as an emitter on supplier invoices and as a
                // receiver on client invoices, whichever origin selected it.
                SqlCodeScript.AppendLine("--Paso 2.Poner en una tabla temporal los num_docs de las facturas de auditanet relacionadas a los rfcs encontrados");
                SqlCodeScript.AppendLine("select r.RFC, GMS.NUM_DOC into #fact_auditanet from #tmpRFC r inner join gMaestraSAT GMS on r.RFC = GMS.RFCEmisorSAT where GMS.NUM_DOC>0 and GMS.OrigenSAT='Proveedores'");
                SqlCodeScript.AppendLine("insert into #fact_auditanet select r.RFC, GMS.NUM_DOC from #tmpRFC r inner join gMaestraSAT GMS on r.RFC = GMS.RFCReceptorSAT where GMS.NUM_DOC>0 and GMS.OrigenSAT='Clientes'");

                SqlCodeScript.AppendLine("--Paso 3.Poner en una tabla temporal los num_docs de las facturas de guardata relacionadas a los rfcs encontrados");
                SqlCodeScript.AppendLine("select r.RFC, GM.NUM_DOC into #fact_guardata from #tmpRFC r inner join " + HeaderTableNamegMaestra + " GM on r.RFC = GM.RFCEmisor where GM.NUM_DOC>0 and GM.Origen='Proveedores'");
                SqlCodeScript.AppendLine("insert into #fact_guardata select r.RFC, GM.NUM_DOC from #tmpRFC r inner join " + HeaderTableNamegMaestra + " GM on r.RFC = GM.RFCReceptor where GM.NUM_DOC>0 and GM.Origen='Clientes'");

                SqlCodeScript.AppendLine("--Paso 4.Guardar en una tabla temporal todos los datos de las facturas encontradas en auditanet");
                // fa.RFC carries the book RFC rather than the invoice's emitter or receiver
                // column. Amounts follow the same signed peso rule as GetRelatedinvoicesScript.
                SqlCodeScript.AppendLine("select cast((1) as bit) as IsAuditaNet, cast((0) as bit) as IsGuardata, GMS.NUM_DOC, SerieSAT, FolioSAT, FechaFacturacionSAT, FechaTimbradoSAT, fa.RFC, RazonSocialEmisorSAT,UUIDSAT,DescuentoSAT,");
                SqlCodeScript.AppendLine("case when TipoComprobanteSAT = 'ingreso' then case when MonedaSAT = 'MXN' or isnull(TipoCambioSAT,0)= 0 then TotalSAT else TotalSAT* TipoCambioSAT end  else case when MonedaSAT = 'MXN'or isnull(TipoCambioSAT,0)= 0 then TotalSAT *-1 else TotalSAT* TipoCambioSAT *-1 end end as TotalSAT,");
                SqlCodeScript.AppendLine("MonedaSAT,VersionSAT,FormaDePagoSAT,MetodoDePagoSAT, cast((0) as bit) as Marcar,OrigenSAT AS Origen,cast(GMS.CanceladoSAT as bit) Cancelado");
                SqlCodeScript.AppendLine("into #auditanet");
                SqlCodeScript.AppendLine("from #fact_auditanet fa inner join gMaestraSAT GMS on fa.NUM_DOC = GMS.NUM_DOC");

                SqlCodeScript.AppendLine("--Paso 5.Guardar en una tabla temporal todos los datos de las facturas encontradas en guardata");
                SqlCodeScript.AppendLine("select cast((0) as bit) as IsAuditaNet, cast((1) as bit) as IsGuardata, GM.NUM_DOC, Serie as SerieSAT, Folio as FolioSAT, FechaFacturacion as FechaFacturacionSAT, FechaTimbrado as FechaTimbradoSAT, fg.RFC, RazonSocialReceptor as RazonSocialReceptorSAT,UUID as UUIDSAT, Descuento as DescuentoSAT,");
                SqlCodeScript.AppendLine("case when TipoComprobante = 'ingreso' then case when Moneda = 'MXN' or isnull(TipoCambio,0)= 0 then Total else Total* TipoCambio end  else case when Moneda = 'MXN'or isnull(TipoCambio,0)= 0 then Total *-1 else Total* TipoCambio *-1 end end as TotalSAT,");
                SqlCodeScript.AppendLine("Moneda, Version, FormaDePago, MetodoDePago, cast((0) as bit) as Marcar, GM.Origen AS Origen,cast(GM.Cancelado as bit) Cancelado");
                SqlCodeScript.AppendLine("into #guardata");
                SqlCodeScript.AppendLine("from #fact_guardata fg inner join " + HeaderTableNamegMaestra + " GM on fg.num_doc = GM.num_doc");

                SqlCodeScript.AppendLine("--Paso 6.Agregar a la tabla temporal de auditanet, los datos de las facturas que se encuentran solo en guardata");
                // Positional insert, as in the other script, so #guardata must keep #auditanet's
                // column order. Rows whose UUID is already present are skipped.
                SqlCodeScript.AppendLine("insert into #auditanet select g.* from #guardata g left outer join #auditanet a  on g.UUIDSAT = a.UUIDSAT where a.UUIDSAT is null");

                SqlCodeScript.AppendLine("--Paso 7.Obtener todos los datos de la tabla temporal #auditanet");
                SqlCodeScript.AppendLine("select *from #auditanet	--2057835");
                SqlCodeScript.AppendLine("--Paso 8.Eliminar las tablas temporales");
                SqlCodeScript.AppendLine("drop table #tmpRFC");
                SqlCodeScript.AppendLine("drop table #fact_auditanet");
                SqlCodeScript.AppendLine("drop table #fact_guardata");
                SqlCodeScript.AppendLine("drop table #auditanet");
                SqlCodeScript.AppendLine("drop table #guardata");

                WriteToBitacora(SqlCodeScript.ToString());

                // Errors are rethrown with only the text of the inner message.
                return SqlHelper.ExecuteDatatable(SqlCodeScript.ToString(), ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_Articulo69DAL.GetRelatedInvoices: {0}", ex.Message));
            }
        }


        /// <summary>
        /// Prefixes the message with the current user's login and appends it to the event log file.
        /// Every exception is swallowed, including one from a missing user, so logging never stops
        /// the caller.
        /// </summary>
        void WriteToBitacora(string _msj)
        {
            try
            {
                _msj = string.Format("{0} {1}", PC.gUsuario.Login, _msj);
                CLS_EventLog.AppendToLogFile(_msj);
            }
            catch { }
        }

        /// <summary>
        /// Convierte un DataRow a un objeto 
        /// </summary>
        /// <param name="row"> Registro de dataset</param>
        /// <returns> La Entidad de tipo CLS_Articulo69Info</returns>
        public CLS_Articulo69Info GetEntityObject(DataRow row)
        {
            // Each mapped column must exist in the row's table, because the DataRow indexer throws
            // for an unknown column; that failure is rethrown as a plain Exception carrying only
            // its message. DBNull values leave the entity's defaults in place.
            CLS_Articulo69Info entityObject = new CLS_Articulo69Info();

            try
            {

                if (row["NUM_DOC"] != DBNull.Value)
                { entityObject.Id = Convert.ToInt32(row["NUM_DOC"]); }

                if (row["RFC"] != DBNull.Value)
                { entityObject.RFC = row["RFC"].ToString(); }

                if (row["RazonSocial"] != DBNull.Value)
                { entityObject.RazonSocial = row["RazonSocial"].ToString(); }

                // This is a direct cast, so the column must hold a Boolean; an int 0 or 1 would
                // throw InvalidCastException.
                if (row["IsArticulo69"] != DBNull.Value)
                { entityObject.IsArticulo69 = (Boolean)row["IsArticulo69"]; }

                if (row["Tipo"] != DBNull.Value)
                { entityObject.Tipo = row["Tipo"].ToString(); }

                if (row["EstatusInvestigacion"] != DBNull.Value)
                { entityObject.EstatusInvestigacion = row["EstatusInvestigacion"].ToString(); }

                if (row["Message"] != DBNull.Value)
                { entityObject.Message = row["Message"].ToString(); }

                if (row["Persona"] != DBNull.Value)
                { entityObject.Persona = row["Persona"].ToString(); }

                // A date that is not DBNull but whose text is empty becomes DateTime.MinValue. Any
                // other text goes through Convert.ToDateTime with the current culture.
                if (row["FechaInicial"] != DBNull.Value)
                {
                    if (!string.IsNullOrEmpty(row["FechaInicial"].ToString()))
                    {
                        entityObject.FechaInicial = Convert.ToDateTime(row["FechaInicial"]);
                    }
                    else
                    {
                        entityObject.FechaInicial = DateTime.MinValue;
                    }
                }

                if (row["FechaPublicacion"] != DBNull.Value)
                {
                    if (!string.IsNullOrEmpty(row["FechaPublicacion"].ToString()))
                    {
                        entityObject.FechaPublicacion = Convert.ToDateTime(row["FechaPublicacion"]);
                    }
                    else
                    {
                        entityObject.FechaPublicacion = DateTime.MinValue;
                    }
                }

                if (row["Origen"] != DBNull.Value)
                { entityObject.Origen = row["Origen"].ToString(); }

                return entityObject;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Loads one active row by NUM_DOC and maps it with the DataRow overload. It returns null
        /// when the book does not resolve or no row matches. Because of num_doc &gt; 0, a zero or
        /// negative id, such as a deleted row's, always gives null.
        /// </summary>
        public CLS_Articulo69Info GetEntityObject(int id)
        {
            try
            {
                CLS_Articulo69Info entityObject = new CLS_Articulo69Info();

                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                string headerTableName = mtoArticulo69.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(headerTableName))
                {
                    // select * must supply every column the DataRow overload reads, so the book
                    // table has to keep those column names.
                    DataTable dtArticulo69 = SqlHelper.ExecuteDatatable(
                    string.Format("select * from {0} where (num_doc >0) and (num_doc ={1})", headerTableName, id), ConnectionString);

                    if (dtArticulo69 != null && dtArticulo69.Rows.Count > 0)
                        return GetEntityObject(dtArticulo69.Rows[0]);
                    else
                        return null;
                }
                else
                    return null;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Metodo para insertar un registro a la tabla relacionada
        /// </summary>
        /// <param name="Articulo69Info">Entidad con datos para actualizar</param>
        /// <returns>El UltReg, Valor entero mayor a 0 de lo contrario significa que ocurrio un error</returns>
        public int Insert(CLS_Articulo69Info Articulo69Info)
        {
            // Sends thirteen fields through Functions.InsertinBook and returns its result. It
            // returns 0 when the entity is null or the book does not resolve.
            // RazonSocial.ToString() throws on a null name, and the dates are converted with
            // DateTime.ToString, so their text follows the current culture.
            try
            {
                if (Articulo69Info != null)
                {
                    List<CLS_FieldValues> fieldTable = new List<CLS_FieldValues>();
                    fieldTable.Add(new CLS_FieldValues("RFC", Articulo69Info.RFC, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    // This line adds two fields, RazonSocial and IsArticulo69; the Boolean is sent
                    // as the text 1 or 0.
                    fieldTable.Add(new CLS_FieldValues("RazonSocial", Articulo69Info.RazonSocial.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING)); fieldTable.Add(new CLS_FieldValues("IsArticulo69", ((Convert.ToBoolean(Articulo69Info.IsArticulo69)) ? 1 : 0).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean));
                    fieldTable.Add(new CLS_FieldValues("Tipo", Articulo69Info.Tipo, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("EstatusInvestigacion", Articulo69Info.EstatusInvestigacion, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("Message", Articulo69Info.Message, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("Persona", Articulo69Info.Persona, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("FechaInicial", Articulo69Info.FechaInicial.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    fieldTable.Add(new CLS_FieldValues("FechaPublicacion", Articulo69Info.FechaPublicacion.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    fieldTable.Add(new CLS_FieldValues("FechaListaSAT", Articulo69Info.FechaListaSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    fieldTable.Add(new CLS_FieldValues("FechaActualizacionLista", Articulo69Info.FechaActualizacionLista.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    fieldTable.Add(new CLS_FieldValues("FechaValidacionRFC", Articulo69Info.FechaValidacionRFC.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    fieldTable.Add(new CLS_FieldValues("Origen", Articulo69Info.Origen, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));

                    // The resolved name only gates the insert; InsertinBook itself receives the
                    // book key, not the table name.
                    CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                    HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        return Functions.InsertinBook(BookName, fieldTable, null, ConnectionString);
                    }
                }
                return 0;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Sends the same thirteen fields, read from a DataRow that must contain every listed
        /// column. DBNull becomes empty text through ToString, except for IsArticulo69, where
        /// Convert.ToBoolean of DBNull throws.
        /// </summary>
        public int Insert(DataRow nRow)
        {
            try
            {
                if (nRow != null)
                {
                    List<CLS_FieldValues> fieldTable = new List<CLS_FieldValues>();
                    fieldTable.Add(new CLS_FieldValues("RFC", nRow["RFC"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("RazonSocial", nRow["RazonSocial"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("IsArticulo69", ((Convert.ToBoolean(nRow["IsArticulo69"])) ? 1 : 0).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean));
                    fieldTable.Add(new CLS_FieldValues("Tipo", nRow["Tipo"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("EstatusInvestigacion", nRow["EstatusInvestigacion"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("Message", nRow["Message"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("Persona", nRow["Persona"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("FechaInicial", nRow["FechaInicial"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    fieldTable.Add(new CLS_FieldValues("FechaPublicacion", nRow["FechaPublicacion"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    fieldTable.Add(new CLS_FieldValues("FechaListaSAT", nRow["FechaListaSAT"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    fieldTable.Add(new CLS_FieldValues("FechaActualizacionLista", nRow["FechaActualizacionLista"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    fieldTable.Add(new CLS_FieldValues("FechaValidacionRFC", nRow["FechaValidacionRFC"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    fieldTable.Add(new CLS_FieldValues("Origen", nRow["Origen"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));

                    CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                    HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        return Functions.InsertinBook(BookName, fieldTable, null, ConnectionString);
                    }
                }
                return 0;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Metodo para actualizar un registro de la tabla relacionada
        /// </summary>
        /// <param name="Articulo69Info">Entidad con datos para actualizar</param>
        /// <returns>Valor diferente de 0 si es correcto de lo contrario ocurrio un error</returns>
        public int Update(CLS_Articulo69Info Articulo69Info)
        {
            // Sends ten fields through Functions.UpdateinBook for the row whose NUM_DOC is the
            // entity's Id. FechaListaSAT, FechaActualizacionLista and FechaValidacionRFC are not
            // in this field list. When the entity is null or the book does not resolve it returns
            // int.MinValue, not the 0 that Insert returns.
            try
            {
                if (Articulo69Info != null)
                {
                    List<CLS_FieldValues> fieldTable = new List<CLS_FieldValues>();

                    fieldTable.Add(new CLS_FieldValues("RFC", Articulo69Info.RFC, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("RazonSocial", Articulo69Info.RazonSocial.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("IsArticulo69", ((Convert.ToBoolean(Articulo69Info.IsArticulo69)) ? 1 : 0).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean));
                    fieldTable.Add(new CLS_FieldValues("Tipo", Articulo69Info.Tipo, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("EstatusInvestigacion", Articulo69Info.EstatusInvestigacion, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("Message", Articulo69Info.Message, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("Persona", Articulo69Info.Persona, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("FechaInicial", Articulo69Info.FechaInicial.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    fieldTable.Add(new CLS_FieldValues("FechaPublicacion", Articulo69Info.FechaPublicacion.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    fieldTable.Add(new CLS_FieldValues("Origen", Articulo69Info.Origen, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));

                    CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                    HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        return Functions.UpdateinBook(BookName, fieldTable, null, (long)Articulo69Info.Id, ConnectionString);
                    }
                }
                return int.MinValue;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// DataRow version that sends all thirteen fields. The row must also have an ID column,
        /// converted with Convert.ToInt32, which identifies the record to update.
        /// </summary>
        public int Update(DataRow nRow)
        {
            try
            {
                if (nRow != null)
                {
                    List<CLS_FieldValues> fieldTable = new List<CLS_FieldValues>();

                    fieldTable.Add(new CLS_FieldValues("RFC", nRow["RFC"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("RazonSocial", nRow["RazonSocial"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("IsArticulo69", ((Convert.ToBoolean(nRow["IsArticulo69"])) ? 1 : 0).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean));
                    fieldTable.Add(new CLS_FieldValues("Tipo", nRow["Tipo"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("EstatusInvestigacion", nRow["EstatusInvestigacion"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("Message", nRow["Message"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("Persona", nRow["Persona"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    fieldTable.Add(new CLS_FieldValues("FechaInicial", nRow["FechaInicial"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    fieldTable.Add(new CLS_FieldValues("FechaPublicacion", nRow["FechaPublicacion"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    fieldTable.Add(new CLS_FieldValues("FechaListaSAT", nRow["FechaListaSAT"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    fieldTable.Add(new CLS_FieldValues("FechaActualizacionLista", nRow["FechaActualizacionLista"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    fieldTable.Add(new CLS_FieldValues("FechaValidacionRFC", nRow["FechaValidacionRFC"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    fieldTable.Add(new CLS_FieldValues("Origen", nRow["Origen"].ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));

                    CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                    HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        return Functions.UpdateinBook(BookName, fieldTable, null, Convert.ToInt32(nRow["ID"]), ConnectionString);
                    }

                }
                return int.MinValue;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Metodo para eliminar un registro de la tabla relacionada
        /// </summary>
        /// <param name="id">Llave compuesta de la tabla relacionada</param>
        public int Delete(int id)
        {
            // Soft delete: negates the matching row's NUM_DOC and returns @@ROWCOUNT, so 1 means
            // the row was hidden and 0 means nothing matched. Most readers in this class filter
            // num_doc > 0, which is what hides the row. The WHERE has no sign test, so a negative
            // id matches a deleted row and makes it active again. int.MinValue means the book did
            // not resolve.
            try
            {
                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(
                    string.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}; SELECT @@ROWCOUNT;", HeaderTableName, id), ConnectionString));
                }
                return int.MinValue; ;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Returns one row per RFC and origin from the article 69 book. Adjuntos flags RFCs that
        /// have documents in the Digitalizador_Articulo69 book, and Marcar is set to 0 for the
        /// caller's use. The rows of an RFC listed more than once are reduced by the #Duplicados,
        /// #Salvados and delete steps. An empty table is returned when the book does not resolve.
        /// </summary>
        public DataTable GetListaRFC()
        {
            DataTable dt = new DataTable();
            StringBuilder cons = new StringBuilder();
            try
            {
                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);
                string Articulo69DiHeaderName = mtoArticulo69.GetHeaderTableName("Digitalizador_Articulo69");
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // #DocDi lists the RFCs with at least one active document of TipoArticulo 0.
                    // distinct keeps one row per RFC, so the left join below cannot multiply rows.
                    cons.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    cons.AppendLine("insert into #DocDi(RFC, Adjunto) ");
                    // Only HeaderTableName is tested above; the digitalizer table name is used as
                    // returned.
                    cons.AppendLine(string.Format("select distinct RFC,CAST(1 as bit) from {0} where NUM_DOC > 0 and TipoArticulo = 0", Articulo69DiHeaderName));
                    cons.AppendLine("");
                    // Dates are held as nvarchar here and cast to date only in the final select.
                    cons.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),[Message] nvarchar(max),Persona nvarchar(1000),FechaInicial nvarchar(100),FechaPublicacion nvarchar(100),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");
                    cons.AppendLine("");
                    cons.AppendLine("insert into #Articulo69 ");
                    cons.AppendLine("select A69.num_doc,A69.rfc,A69.RazonSocial,A69.Tipo,A69.IsArticulo69,");
                    cons.AppendLine("A69.EstatusInvestigacion,A69.[Message],A69.Persona,A69.FechaInicial,A69.FechaPublicacion,A69.Origen,0,Dc.Adjunto");
                    cons.AppendLine("from RFCArticulo69 A69");
                    // The collation clause makes the RFC comparison case- and accent-insensitive
                    // whatever the two tables' own collations are. RFCs without documents get a
                    // null Adjuntos.
                    cons.AppendLine("left outer join  #DocDi Dc on A69.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC ");
                    cons.AppendLine("where num_doc > 0");

                    cons.AppendLine("");
                    cons.AppendLine("-- RFCs duplicados");
                    // For each RFC that occurs more than once, keeps one line per RFC and origin
                    // with its greatest FechaInicial.
                    cons.AppendLine("select rfc, origen, max(fechainicial) as FechaInicial into #Duplicados from #Articulo69 ");
                    cons.AppendLine("where rfc in (SELECT RFC FROM #Articulo69 GROUP BY RFC HAVING COUNT(RFC)>1) group by rfc, origen");

                    cons.AppendLine("");

                    cons.AppendLine(" -- Registros que salvaremos, la fecha de inicio mas reciente de la publicacion");
                    cons.AppendLine("select d.rfc, d.origen, d.fechainicial, a.Id");
                    cons.AppendLine("into #Salvados");
                    // For each duplicated RFC and origin, picks the Id of one row that carries
                    // that greatest FechaInicial. These Ids survive the delete below.
                    cons.AppendLine("from #Duplicados d left outer join #Articulo69 a on (a.rfc = d.rfc and a.Origen = d.Origen and a.FechaInicial = a.FechaInicial and a.Id in (select top 1 x.id from #Articulo69 x where x.rfc = d.RFC and x.Origen = d.Origen and x.FechaInicial = d.FechaInicial))");
                    cons.AppendLine("order by d.RFC, d.Origen, d.FechaInicial");
                    cons.AppendLine("");

                    cons.AppendLine("-- Boramos los registros duplicados");
                    // Removes the remaining rows of duplicated RFCs. Example: RFC X with ID 5
                    // (Proveedores, older date), ID 9 (Proveedores, newer date) and ID 12
                    // (Clientes) keeps 9 and 12 and deletes 5. RFCs that appear only once are
                    // never touched.
                    cons.AppendLine("delete #Articulo69");
                    cons.AppendLine("where RFC in (SELECT a.RFC FROM #Articulo69 a GROUP BY a.RFC HAVING COUNT(a.RFC)>1)");
                    cons.AppendLine("and ID not in (select s.Id from #Salvados s)");
                    cons.AppendLine("");

                    cons.AppendLine("-- Resultado Final...");
                    // The FechaInicial and FechaPublicacion text is cast to date here, so text SQL
                    // Server cannot convert makes the whole batch fail.
                    cons.AppendLine("select ID, RFC, RazonSocial, Tipo, IsArticulo69, EstatusInvestigacion,[Message], Persona, cast((FechaInicial) as date) as FechaInicial, cast((FechaPublicacion) as date) as FechaPublicacion, Origen, Marcar, Adjuntos  from #Articulo69 ");
                    cons.AppendLine("order by RFC");
                    cons.AppendLine("");

                    cons.AppendLine("drop table #Articulo69");
                    cons.AppendLine("drop table #DocDi");
                    cons.AppendLine("drop table #Duplicados ");
                    cons.AppendLine("drop table #Salvados");

                    dt = SqlHelper.ExecuteDatatable(cons.ToString(), ConnectionString, 999);
                    return dt;
                }
                else
                    return dt;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Same reduction as GetListaRFC. FechaListaSAT, FechaActualizacionLista and
        /// FechaValidacionRFC are added to the temp table and returned as stored text, without a
        /// cast to date.
        /// </summary>
        public DataTable GetLista_RFC()
        {
            DataTable dt = new DataTable();
            StringBuilder cons = new StringBuilder();
            try
            {
                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);
                string Articulo69DiHeaderName = mtoArticulo69.GetHeaderTableName("Digitalizador_Articulo69");
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    cons.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    cons.AppendLine("insert into #DocDi(RFC, Adjunto) ");
                    cons.AppendLine(string.Format("select distinct RFC,CAST(1 as bit) from {0} where NUM_DOC > 0 and TipoArticulo = 0", Articulo69DiHeaderName));
                    cons.AppendLine("");
                    cons.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),[Message] nvarchar(max),Persona nvarchar(1000),FechaInicial nvarchar(100),FechaPublicacion nvarchar(100),Origen nvarchar(50),Marcar Bit, Adjuntos BIT, FechaListaSAT nvarchar(100), FechaActualizacionLista nvarchar(100), FechaValidacionRFC nvarchar(100))");
                    cons.AppendLine("");
                    cons.AppendLine("insert into #Articulo69 ");
                    cons.AppendLine("select A69.num_doc,A69.rfc,A69.RazonSocial,A69.Tipo,A69.IsArticulo69,");
                    cons.AppendLine("A69.EstatusInvestigacion,A69.[Message],A69.Persona,A69.FechaInicial,A69.FechaPublicacion,A69.Origen,0,Dc.Adjunto, A69.FechaListaSAT, A69.FechaActualizacionLista, A69.FechaValidacionRFC ");
                    cons.AppendLine("from RFCArticulo69 A69");
                    cons.AppendLine("left outer join  #DocDi Dc on A69.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC ");
                    cons.AppendLine("where num_doc > 0");

                    cons.AppendLine("");
                    cons.AppendLine("-- RFCs duplicados");
                    cons.AppendLine("select rfc, origen, max(fechainicial) as FechaInicial into #Duplicados from #Articulo69 ");
                    cons.AppendLine("where rfc in (SELECT RFC FROM #Articulo69 GROUP BY RFC HAVING COUNT(RFC)>1) group by rfc, origen");

                    cons.AppendLine("");

                    cons.AppendLine(" -- Registros que salvaremos, la fecha de inicio mas reciente de la publicacion");
                    cons.AppendLine("select d.rfc, d.origen, d.fechainicial, a.Id");
                    cons.AppendLine("into #Salvados");
                    cons.AppendLine("from #Duplicados d left outer join #Articulo69 a on (a.rfc = d.rfc and a.Origen = d.Origen and a.FechaInicial = a.FechaInicial and a.Id in (select top 1 x.id from #Articulo69 x where x.rfc = d.RFC and x.Origen = d.Origen and x.FechaInicial = d.FechaInicial))");
                    cons.AppendLine("order by d.RFC, d.Origen, d.FechaInicial");
                    cons.AppendLine("");

                    cons.AppendLine("-- Boramos los registros duplicados");
                    cons.AppendLine("delete #Articulo69");
                    cons.AppendLine("where RFC in (SELECT a.RFC FROM #Articulo69 a GROUP BY a.RFC HAVING COUNT(a.RFC)>1)");
                    cons.AppendLine("and ID not in (select s.Id from #Salvados s)");
                    cons.AppendLine("");

                    cons.AppendLine("-- Resultado Final...");
                    cons.AppendLine("select ID, RFC, RazonSocial, Tipo, IsArticulo69, EstatusInvestigacion,[Message], Persona, cast((FechaInicial) as date) as FechaInicial, cast((FechaPublicacion) as date) as FechaPublicacion, Origen, Marcar, Adjuntos, FechaListaSAT, FechaActualizacionLista, FechaValidacionRFC  from #Articulo69 ");
                    cons.AppendLine("order by RFC");
                    cons.AppendLine("");

                    cons.AppendLine("drop table #Articulo69");
                    cons.AppendLine("drop table #DocDi");
                    cons.AppendLine("drop table #Duplicados ");
                    cons.AppendLine("drop table #Salvados");

                    dt = SqlHelper.ExecuteDatatable(cons.ToString(), ConnectionString, 999);
                    return dt;
                }
                else
                    return dt;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Returns one row per RFC, the one with the highest NUM_DOC, whereas GetListaRFC keeps one
        /// per RFC and origin. With JustNew, only rows whose FHA_ALTA falls on today enter the temp
        /// table, so the reduction sees only those rows. The script is written to RFCUnicos.txt
        /// before it runs.
        /// </summary>
        public DataTable GetListaRFC2(bool JustNew = false)
        {
            DataTable dt = new DataTable();
            StringBuilder cons = new StringBuilder();
            try
            {
                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);
                string Articulo69DiHeaderName = mtoArticulo69.GetHeaderTableName("Digitalizador_Articulo69");
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    cons.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    // There is no distinct here, so an RFC with several documents joins several
                    // times below. The final GROUP BY folds those identical rows back into one.
                    cons.AppendLine(string.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =0", Articulo69DiHeaderName));
                    cons.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),[Message] nvarchar(max),Persona nvarchar(1000),FechaInicial nvarchar(100),FechaPublicacion nvarchar(100),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");
                    cons.AppendLine("insert into #Articulo69 ");
                    cons.AppendLine("select A69.num_doc,A69.rfc,A69.RazonSocial,A69.Tipo,A69.IsArticulo69,");
                    cons.AppendLine("A69.EstatusInvestigacion,A69.[Message],A69.Persona,A69.FechaInicial,A69.FechaPublicacion,A69.Origen,0,Dc.Adjunto");
                    cons.AppendLine(string.Format("from {0} A69", HeaderTableName));
                    cons.AppendLine("left outer join  #DocDi Dc on A69.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC ");
                    cons.AppendLine("where num_doc > 0");
                    // Must be appended between the WHERE and the ORDER BY so that it becomes part
                    // of the WHERE clause.
                    if (JustNew)
                    {
                        cons.AppendLine($" AND CAST(A69. FHA_ALTA AS DATE)= CAST(GETDATE() AS DATE) ");
                    }
                    cons.AppendLine("order by A69.FHA_ALTA desc");
                    cons.AppendLine("select rfc, origen, count(rfc) as total into #rfcdup  from #Articulo69");
                    cons.AppendLine("group by rfc, origen");
                    cons.AppendLine("having count(rfc) > 1");
                    // Produces one line per RFC with its highest ID. The left join to #rfcdup adds
                    // or removes no RFCs, because grouping by RFC collapses any repeats. Example:
                    // RFC X with IDs 5 (Proveedores) and 12 (Clientes) yields only ID 12.
                    cons.AppendLine("select A69.rfc, max(A69.FechaInicial) as fecha,MAX(A69.ID) as ID into #RFCUNIQ from #Articulo69 A69");
                    cons.AppendLine("left outer join  #rfcdup rd on A69.RFC collate SQL_Latin1_General_CP1_CI_AS =rd.RFC");
                    cons.AppendLine("group by  A69.rfc");
                    cons.AppendLine("order by A69.rfc");
                    // Keeps the rows whose ID equals the per-RFC maximum. Grouping by every other
                    // column, with max(ID), merges the copies produced by the #DocDi join.
                    cons.AppendLine("select max(A69.ID) as ID, A69.RFC, A69.RazonSocial, A69.Tipo, A69.IsArticulo69, A69.EstatusInvestigacion, A69.Message, A69.Persona, A69.FechaInicial,");
                    cons.AppendLine("A69.FechaPublicacion, A69.Origen, A69.Marcar, A69.Adjuntos");
                    cons.AppendLine("from #Articulo69  A69");
                    cons.AppendLine("left outer join  #RFCUNIQ RU on A69.RFC collate SQL_Latin1_General_CP1_CI_AS =RU.RFC ");
                    cons.AppendLine("WHERE a69.ID = RU.ID--cast ((A69.FechaInicial) as date) = RU.FECHA");
                    cons.AppendLine("GROUP BY A69.RFC, A69.RazonSocial, A69.Tipo, A69.IsArticulo69, A69.EstatusInvestigacion, A69.Message, A69.Persona, A69.FechaInicial,A69.FechaPublicacion, A69.Origen, A69.Marcar, A69.Adjuntos");
                    cons.AppendLine("order by  max(A69.ID), rfc, tipo, fechainicial--ID, Origen");
                    cons.AppendLine("drop table #Articulo69");
                    cons.AppendLine("drop table #DocDi");
                    cons.AppendLine("drop table #rfcdup");
                    cons.AppendLine("DROP TABLE #RFCUNIQ");
                    CLS_FileAccess.WriteTextFile("RFCUnicos.txt", cons.ToString());
                    dt = SqlHelper.ExecuteDatatable(cons.ToString(), ConnectionString, 999);
                    return dt;
                }
                else
                    return dt;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        public DataTable GetListaRFC(string FHAINI, string FHAFIN, string Campo, string Origen)
        {
            DataTable dt = new DataTable();
            StringBuilder cons = new StringBuilder();
            string FechaWhere = string.Empty;
            string OrigenWhere = string.Empty;
            try
            {

                if (Campo == "Todos")
                {
                    FechaWhere = " ";

                    if (Origen == "Todos")
                    { OrigenWhere = " "; }
                    else
                    { OrigenWhere = string.Format(" and origen ='{0}' ", EscapeSql(Origen)); }
                }
                else
                {
                    // dateadd and datediff from day 0 truncate both sides to midnight, so BETWEEN
                    // includes whole days at both ends; a start and end on the same day match any
                    // time on that day. The bounds are passed as string literals and converted by
                    // SQL Server.
                    FechaWhere = string.Format(" and dateadd(dd, datediff(dd, 0, {0}), 0) BETWEEN dateadd(dd, datediff(dd, 0, '{1}'), 0) and dateadd(dd, datediff(dd, 0, '{2}'), 0)", QuoteSqlIdentifier(Campo), EscapeSql(FHAINI), EscapeSql(FHAFIN));
                    if (Origen == "Todos")
                    { OrigenWhere = " "; }
                    else
                    { OrigenWhere = string.Format(" and origen ='{0}'", EscapeSql(Origen)); }
                }

                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);
                string Articulo69DiHeaderName = mtoArticulo69.GetHeaderTableName("Digitalizador_Articulo69");
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    cons.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    cons.AppendLine(string.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =0", Articulo69DiHeaderName));
                    cons.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),[Message] nvarchar(max),Persona nvarchar(1000),FechaInicial nvarchar(100),FechaPublicacion nvarchar(100),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");

                    cons.AppendLine("declare @ID int");
                    cons.AppendLine("declare @RFC nvarchar(30)");
                    cons.AppendLine("set @ID =0");
                    cons.AppendLine("set @RFC =''");

                    cons.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    cons.AppendLine(string.Format("SELECT distinct rfc from {0} where num_doc>0 {1} {2}", HeaderTableName, FechaWhere, OrigenWhere));
                    cons.AppendLine("OPEN #ListaNegra  ");
                    cons.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    cons.AppendLine("INTO @RFC");
                    cons.AppendLine("WHILE @@FETCH_STATUS = 0  ");
                    cons.AppendLine("BEGIN  ");
                    cons.AppendLine("insert into #Articulo69 ");
                    // top 1 with order by FHA_ALTA desc inserts the newest active row for the
                    // current RFC.
                    cons.AppendLine("select top 1 A69.num_doc,A69.rfc,A69.RazonSocial, A69.Tipo,A69.IsArticulo69,");
                    cons.AppendLine("A69.EstatusInvestigacion,A69.[Message],A69.Persona,A69.FechaInicial,A69.FechaPublicacion,A69.Origen,0,Dc.Adjunto");
                    cons.AppendLine(string.Format("from {0} A69", HeaderTableName));
                    cons.AppendLine(string.Format("left outer join  #DocDi Dc on A69.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC "));
                    cons.AppendLine(string.Format("where num_doc >0 and A69.RFC =@RFC order by A69.FHA_ALTA desc"));
                    cons.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    cons.AppendLine("END");
                    cons.AppendLine("CLOSE #ListaNegra");
                    cons.AppendLine("DEALLOCATE #ListaNegra ");
                    // Results are ordered by ID and then by Origen.
                    cons.AppendLine("select ID,RFC,RazonSocial,Tipo,IsArticulo69,EstatusInvestigacion,[Message],Persona,cast ((FechaInicial) as date )as FechaInicial,cast((FechaPublicacion) as date) as FechaPublicacion,Origen,Marcar,Adjuntos  from #Articulo69 ");
                    cons.AppendLine("order by ID,Origen");

                    cons.AppendLine("drop table #Articulo69");
                    cons.AppendLine("drop table #DocDi");
                    dt = SqlHelper.ExecuteDatatable(cons.ToString(), ConnectionString, 999);
                    return dt;
                }
                else
                    return dt;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Metodo para validar si existe un RFC en lista negra
        /// </summary>
        /// <param name="RFC">RFC a buscar</param>
        /// <param name="Tipo">Tipo de lista negra</param>
        /// <returns>Folio encontrado, Si es 0 no se encontro</returns>
        public int ValidarRFC(string RFC, string Tipo)
        {
            // Scans the RFC's active rows from the newest FHA_ALTA to the oldest and returns the
            // NUM_DOC of the first row whose Tipo equals Tipo, ignoring case. It returns 0 when no
            // row has that type and -1 when the book does not resolve. Example: rows Firmes
            // (newest) and Exigibles, searched with Tipo 'exigibles', return the Exigibles row's
            // number.
            DataTable dt = new DataTable();
            try
            {
                string[] ListaEstatus =
                {  "CANCELADOS",
                   "CONDONADOS",
                   "EXIGIBLES",
                   "FIRMES",
                   "NO LOCALIZADOS",
                   "RETORNO INVERSIONES",
                   "SENTENCIAS",
                };

                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    dt = SqlHelper.ExecuteDatatable(
                        string.Format("select num_doc,RFC,RazonSocial,Tipo,Message,Persona,FechaInicial,FechaPublicacion,EstatusInvestigacion,Origen from {0} where num_doc>0 and  rfc='{1}' order by FHA_ALTA desc;", HeaderTableName, EscapeSql(RFC)), ConnectionString);

                    if (dt != null && dt.Rows.Count > 0)
                    {
                        foreach (DataRow row in dt.Rows)
                        {
                            if (string.Compare(row["Tipo"].ToString(), Tipo, true) == 0)
                            {
                                return Convert.ToInt32(row["num_doc"].ToString());
                            }
                        }
                        return 0;
                    }
                    return 0;
                }
                return -1;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Looks only at the RFC's newest active row. It returns that row's NUM_DOC when
        /// FechaInicial is on or after the row's FechaInicial and the row's Tipo equals Tipo
        /// exactly, case included, unlike the other overload. Otherwise it returns 0, or -1 when
        /// the book does not resolve.
        /// </summary>
        public int ValidarRFC(string RFC, string Tipo, DateTime FechaInicial)
        {
            DataTable dt = new DataTable();
            try
            {
                string[] ListaEstatus =
                {  "CANCELADOS",
                   "CONDONADOS",
                   "EXIGIBLES",
                   "FIRMES",
                   "NO LOCALIZADOS",
                   "RETORNO INVERSIONES",
                   "SENTENCIAS",
                };

                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    dt = SqlHelper.ExecuteDatatable(
                        string.Format("select top 1 num_doc,RFC,RazonSocial,Tipo,Message,Persona,FechaInicial,FechaPublicacion,EstatusInvestigacion,Origen from {0} where num_doc>0 and  rfc='{1}' order by FHA_ALTA desc;", HeaderTableName, EscapeSql(RFC)), ConnectionString);

                    if (dt != null && dt.Rows.Count > 0)
                    {
                        foreach (DataRow row in dt.Rows)
                        {
                            // A DBNull start date counts as DateTime.MinValue, so the date test
                            // then always passes. Example: a row dated day 10 and an argument of
                            // day 9 give 0 even when the type matches.
                            if (FechaInicial >= (row["FechaInicial"] == DBNull.Value ? DateTime.MinValue : Convert.ToDateTime(row["FechaInicial"].ToString())))
                            {
                                if (row["Tipo"].ToString() == Tipo)
                                {
                                    return Convert.ToInt32(row["num_doc"].ToString());
                                }
                            }

                            return 0;
                        }
                    }
                    return 0;
                }
                return -1;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Sets EstatusInvestigacion on every row whose NUM_DOC is in the comma list and returns
        /// the number of rows changed, or -1 when the book does not resolve. ToSqlInList turns the
        /// ids into quoted literals, and SQL Server converts them to compare with NUM_DOC.
        /// </summary>
        public int CambiarEstatusInvestigacion(string ListaID, string Estatus)
        {
            CLS_EstatusInvestigacionInfo NewEntityObject = new CLS_EstatusInvestigacionInfo();
            try
            {
                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                string headerTableName = mtoArticulo69.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(headerTableName))
                {
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(
                    string.Format("UPDATE {0} SET EstatusInvestigacion = '{1}' WHERE NUM_DOC in ({2}); SELECT @@ROWCOUNT;", headerTableName, EscapeSql(Estatus), ToSqlInList(ListaID)), ConnectionString));
                }

                return -1;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }


        /// <summary>
        /// Returns the RFC's newest active row with every column. It gives an empty table when no
        /// such row exists and null when the book does not resolve.
        /// </summary>
        public DataTable ValidarEstatusRFC(string RFC)
        {
            DataTable dt = new DataTable();
            try
            {
                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    return SqlHelper.ExecuteDatatable(string.Format("select top 1 * from {0} where num_doc>0 and rfc='{1}' order by FHA_ALTA desc;", HeaderTableName, EscapeSql(RFC)), ConnectionString);
                }
                return null;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Delegates to the usp_rpt_Articulo69_EstatusRFC stored procedure with the article fixed
        /// to the string "69". The result's shape comes from that procedure.
        /// </summary>
        public DataTable ValidarEstatusRFC(string RFC, int Origen)
        {
            try
            {
                Hashtable sqlParams = new Hashtable
                {
                    { "@ARTICULO", "69"},
                    { "@RFC", RFC},
                    { "@ORIGEN", Origen}
                };

                return SqlHelper.GetTableFromStoredProcedure("usp_rpt_Articulo69_EstatusRFC", sqlParams, ConnectionString);
            }
            catch (Exception ex) { throw new Exception(string.Format("ValidarEstatusRFC: {0}", ex.Message)); }
        }

        /// <summary>
        /// Works like the cursor overload of GetListaRFC, but the RFC set comes from a comma list
        /// instead of date filters, and FechaListaSAT and FechaActualizacionLista are added. A null
        /// or empty list becomes a single empty literal, which ToSqlInList keeps as is, so the IN
        /// clause still has one item.
        /// </summary>
        public DataTable GetListaRFC(string ListaRFC)
        {
            DataTable dt = new DataTable();
            StringBuilder cons = new StringBuilder();
            try
            {
                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);
                string Articulo69DiHeaderName = mtoArticulo69.GetHeaderTableName("Digitalizador_Articulo69");

                if (string.IsNullOrEmpty(ListaRFC))
                {
                    ListaRFC = "''";
                }

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    cons.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    cons.AppendLine(string.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =0", Articulo69DiHeaderName));
                    cons.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),[Message] nvarchar(max),Persona nvarchar(1000),FechaInicial nvarchar(100),FechaPublicacion nvarchar(100),FechaListaSAT nvarchar(100), FechaActualizacionLista nvarchar(100),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");

                    cons.AppendLine("declare @ID int");
                    cons.AppendLine("declare @RFC nvarchar(30)");
                    cons.AppendLine("set @ID =0");
                    cons.AppendLine("set @RFC =''");

                    cons.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    cons.AppendLine(string.Format("SELECT distinct rfc from {0} where num_doc>0 and rfc in ({1})", HeaderTableName, ToSqlInList(ListaRFC)));
                    cons.AppendLine("OPEN #ListaNegra  ");
                    cons.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    cons.AppendLine("INTO @RFC");
                    cons.AppendLine("WHILE @@FETCH_STATUS = 0  ");
                    cons.AppendLine("BEGIN  ");
                    cons.AppendLine("insert into #Articulo69 ");

                    cons.AppendLine("select top 1 A69.num_doc,A69.rfc,A69.RazonSocial,A69.Tipo,A69.IsArticulo69,");
                    cons.AppendLine("A69.EstatusInvestigacion,A69.[Message],A69.Persona,A69.FechaInicial,A69.FechaPublicacion,A69.FechaListaSAT,A69.FechaActualizacionLista,A69.Origen,0,Dc.Adjunto");

                    cons.AppendLine(string.Format("from {0} A69", HeaderTableName));
                    cons.AppendLine(string.Format("left outer join  #DocDi Dc on A69.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC "));

                    cons.AppendLine(string.Format("where num_doc >0 and A69.RFC =@RFC order by A69.FHA_ALTA desc"));

                    cons.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    cons.AppendLine("END");
                    cons.AppendLine("CLOSE #ListaNegra");
                    cons.AppendLine("DEALLOCATE #ListaNegra ");
                    // The final select returns FechaActualizacionLista before FechaListaSAT, the
                    // reverse of the temp table's order, so callers that read by position must
                    // follow this order.
                    cons.AppendLine("select ID,RFC,RazonSocial,Tipo,IsArticulo69,EstatusInvestigacion,[Message],Persona,cast ((FechaInicial) as date )as FechaInicial,cast((FechaPublicacion)as date) as FechaPublicacion,cast(FechaActualizacionLista as date) as FechaActualizacionLista, cast(FechaListaSAT as date) as FechaListaSAT,Origen,Marcar,Adjuntos from #Articulo69 ");
                    cons.AppendLine("order by ID,Origen");

                    cons.AppendLine("drop table #Articulo69");
                    cons.AppendLine("drop table #DocDi");


                    dt = SqlHelper.ExecuteDatatable(cons.ToString(), ConnectionString);
                    return dt;
                }
                else
                    return dt;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Works on a branch database given by ConexionSucursales, both to resolve the book and to
        /// run the batch, and overwrites the shared HeaderTableName field with that database's
        /// table. For each distinct active RFC it takes the newest row and stamps the given Empresa
        /// and Division on it. Usuario is the last modifying user, or the creating user when none
        /// is stored. FechaCambio is FHA_CAMBIO, or FHA_ALTA when that is null.
        /// </summary>
        public DataTable GetListaRFCSucursales(string ConexionSucursales, string Empresa, string Division)
        {
            DataTable dt = new DataTable();
            StringBuilder cons = new StringBuilder();
            try
            {
                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConexionSucursales };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    cons.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),Origen nvarchar(50),Empresa nvarchar(2000),EstatusInvestigacion nvarchar(150),Usuario nvarchar(100),FechaCambio datetime,Division nvarchar(500))");
                    cons.AppendLine("declare @ID int");
                    cons.AppendLine("declare @RFC nvarchar(30)");
                    cons.AppendLine("set @ID =0");
                    cons.AppendLine("set @RFC =''");

                    cons.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    cons.AppendLine(string.Format("SELECT distinct rfc from {0} where num_doc>0", HeaderTableName));
                    cons.AppendLine("OPEN #ListaNegra  ");
                    cons.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    cons.AppendLine("INTO @RFC");
                    cons.AppendLine("WHILE @@FETCH_STATUS = 0  ");
                    cons.AppendLine("BEGIN  ");
                    cons.AppendLine("insert into #Articulo69 ");
                    cons.AppendLine(string.Format("select top 1 num_doc,rfc,RazonSocial,Tipo,Origen,'{0}',", EscapeSql(Empresa)));
                    cons.AppendLine(string.Format("EstatusInvestigacion,case when isnull(ULTIMOUSR ,'' )='' then USUARIO else ULTIMOUSR end , case when isnull(FHA_CAMBIO,'' )='' then FHA_ALTA else FHA_CAMBIO end, '{0}' ", EscapeSql(Division)));
                    cons.AppendLine(string.Format("from {0} where num_doc>0 and RFC=@RFC order by FHA_ALTA desc", HeaderTableName));
                    cons.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    cons.AppendLine("END");
                    cons.AppendLine("CLOSE #ListaNegra");
                    cons.AppendLine("DEALLOCATE #ListaNegra ");
                    cons.AppendLine("select *  from #Articulo69 order by ID");
                    cons.AppendLine("drop table #Articulo69");

                    dt = SqlHelper.ExecuteDatatable(cons.ToString(), ConexionSucursales);
                    return dt;
                }
                else
                    return dt;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Same per-RFC newest-row listing for a branch database as GetListaRFCSucursales, with
        /// Message, Persona and the four date columns added. FechaCambio is stored as text here.
        /// </summary>
        public DataTable GetRFCSListaNegra(string ConexionSucursales, string Empresa, string Division)
        {
            DataTable dt = new DataTable();
            StringBuilder cons = new StringBuilder();
            try
            {
                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConexionSucursales };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    cons.AppendLine("create table #Articulo69 (ID int, RFC nvarchar(30), RazonSocial nvarchar(2000), Tipo nvarchar(50),Origen nvarchar(50), Empresa nvarchar(2000), EstatusInvestigacion nvarchar(150), Usuario nvarchar(100), FechaCambio nvarchar(1000), Division nvarchar(500), [Message] nvarchar(max),Persona nvarchar(1000),FechaInicial nvarchar(100),FechaPublicacion nvarchar(100), FechaListaSAT nvarchar(100), FechaActualizacionLista nvarchar(100))");

                    cons.AppendLine("declare @ID int");
                    cons.AppendLine("declare @RFC nvarchar(30)");
                    cons.AppendLine("set @ID =0");
                    cons.AppendLine("set @RFC =''");
                    cons.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    cons.AppendLine(string.Format("SELECT distinct rfc from {0} where num_doc>0", HeaderTableName));
                    cons.AppendLine("OPEN #ListaNegra  ");
                    cons.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    cons.AppendLine("INTO @RFC");
                    cons.AppendLine("WHILE @@FETCH_STATUS = 0  ");
                    cons.AppendLine("BEGIN  ");
                    cons.AppendLine("insert into #Articulo69 ");
                    cons.AppendLine(string.Format("select top 1 num_doc,rfc,RazonSocial,Tipo,Origen,'{0}',", EscapeSql(Empresa)));
                    cons.AppendLine(string.Format("EstatusInvestigacion,case when isnull(ULTIMOUSR ,'' )='' then USUARIO else ULTIMOUSR end , case when isnull(FHA_CAMBIO,'' )='' then FHA_ALTA else FHA_CAMBIO end, '{0}', Message, Persona, FechaInicial, FechaPublicacion, FechaListaSAT, FechaActualizacionLista ", EscapeSql(Division)));
                    cons.AppendLine(string.Format("from {0} where num_doc>0 and RFC=@RFC order by FHA_ALTA desc", HeaderTableName));
                    cons.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    cons.AppendLine("END");
                    cons.AppendLine("CLOSE #ListaNegra");
                    cons.AppendLine("DEALLOCATE #ListaNegra ");

                    cons.AppendLine("select *  from #Articulo69 order by ID");
                    // The file is written before the drop statement is appended, so RFCS.txt holds
                    // the script without its cleanup line.
                    CLS_FileAccess.WriteTextFile("RFCS.txt", cons.ToString());

                    cons.AppendLine("drop table #Articulo69");


                    dt = SqlHelper.ExecuteDatatable(cons.ToString(), ConexionSucursales);
                    return dt;
                }
                else
                    return dt;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Adds to the branch listing a signed invoice total per RFC taken from gMaestraSAT on the
        /// same branch connection. RFCs with no invoices get a null TotalFacturas because of the
        /// final left join.
        /// </summary>
        public DataTable GetRFCSListaNegraDetallado(string ConexionSucursales, string Empresa, string Division)
        {
            DataTable dt = new DataTable();
            StringBuilder cons = new StringBuilder();
            try
            {
                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConexionSucursales };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    cons.AppendLine("create table #Articulo69 (ID int, RFC nvarchar(30), RazonSocial nvarchar(2000), Tipo nvarchar(50),Origen nvarchar(50), Empresa nvarchar(2000), EstatusInvestigacion nvarchar(150), Usuario nvarchar(100), FechaCambio nvarchar(500), Division nvarchar(500), [Message] nvarchar(max),Persona nvarchar(1000),FechaInicial nvarchar(100),FechaPublicacion nvarchar(100), FechaListaSAT nvarchar(100), FechaActualizacionLista nvarchar(100))");
                    cons.AppendLine("create table #TotalesFacturaje (TotalFacturas float,RFC nvarchar(30))");
                    cons.AppendLine("create table #TempCant (TotalFacturas float,RFC nvarchar(30))");

                    cons.AppendLine("declare @ID int");
                    cons.AppendLine("declare @RFC nvarchar(30)");
                    cons.AppendLine("set @ID =0");
                    cons.AppendLine("set @RFC =''");

                    cons.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    cons.AppendLine(string.Format("SELECT distinct rfc from {0} where num_doc>0", HeaderTableName));
                    cons.AppendLine("OPEN #ListaNegra  ");
                    cons.AppendLine("FETCH NEXT FROM #ListaNegra   ");

                    cons.AppendLine("INTO @RFC");
                    cons.AppendLine("WHILE @@FETCH_STATUS = 0  ");
                    cons.AppendLine("BEGIN  ");

                    cons.AppendLine("insert into #TempCant ");
                    // Income adds the total times the exchange rate, EGRESO and TRASLADO subtract
                    // it, and any other type adds 0; a null or zero rate counts as 1. Example: an
                    // income of 100 at rate 0 plus an EGRESO of 50 at rate 20 gives 100 - 1000 =
                    // -900. The RFC column takes the receiver on Clientes rows and the emitter
                    // otherwise.
                    cons.AppendLine("SELECT SUM(CASE WHEN UPPER(TipoComprobanteSAT)='INGRESO' then totalsat*iif(TipoCambioSAT is null,isnull(TipoCambioSAT,1),iif(TipoCambioSAT=0,replace(TipoCambioSAT,0,1),tipoCambioSAT)) WHEN UPPER(TipoComprobanteSAT)='EGRESO' then (totalsat*iif(TipoCambioSAT is null,isnull(TipoCambioSAT,1),iif(TipoCambioSAT=0,replace(TipoCambioSAT,0,1),tipoCambioSAT)))*-1 WHEN UPPER(TipoComprobanteSAT)='TRASLADO' then (totalsat*iif(TipoCambioSAT is null,isnull(TipoCambioSAT,1),iif(TipoCambioSAT=0,replace(TipoCambioSAT,0,1),tipoCambioSAT)))*-1 else 0 END) AS TotalFacturas,IIF(OrigenSAT='Clientes',RFCReceptorSAT, RFCEmisorSAT) as RFC ");
                    cons.AppendLine("from gMaestraSAT where (RFCEmisorSAT= @RFC OR RFCReceptorSAT=@RFC) Group by RFCReceptorSAT, RFCEmisorSAT, OrigenSAT ");

                    cons.AppendLine("insert into #Articulo69 ");
                    cons.AppendLine(string.Format("select top 1 num_doc,rfc,RazonSocial,Tipo,Origen,'{0}',", EscapeSql(Empresa)));
                    cons.AppendLine(string.Format("EstatusInvestigacion,case when isnull(ULTIMOUSR ,'' )='' then USUARIO else ULTIMOUSR end , case when isnull(FHA_CAMBIO,'' )='' then FHA_ALTA else FHA_CAMBIO end, '{0}', Message, Persona, FechaInicial, FechaPublicacion, FechaListaSAT, FechaActualizacionLista ", EscapeSql(Division)));
                    cons.AppendLine(string.Format("from {0} where num_doc>0 and RFC=@RFC order by FHA_ALTA desc", HeaderTableName));
                    cons.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    cons.AppendLine("END");
                    cons.AppendLine("CLOSE #ListaNegra");
                    cons.AppendLine("DEALLOCATE #ListaNegra ");

                    // The per-group sums are added up again per RFC and rounded to two decimals by
                    // the numeric(36,2) cast.
                    cons.AppendLine("insert into #TotalesFacturaje");
                    cons.AppendLine("select CAST(SUM(TotalFacturas) as numeric(36,2)), RFC from #TempCant group by RFC");

                    cons.AppendLine("select A69.*,TF.TotalFacturas  from #Articulo69 A69 left join #TotalesFacturaje TF on A69.RFC=TF.RFC order by ID");
                    CLS_FileAccess.WriteTextFile("RFCS.txt", cons.ToString());


                    cons.AppendLine("drop table #Articulo69");
                    cons.AppendLine("drop table #TotalesFacturaje");
                    cons.AppendLine("drop table #TempCant");

                    dt = SqlHelper.ExecuteDatatable(cons.ToString(), ConexionSucursales);
                    return dt;
                }
                else
                    return dt;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Delegates to CLS_ClientDAL.GetAll and wraps any failure with this method's name.
        /// </summary>
        public List<CLS_ClientInfo> GetClients()
        {
            try
            {
                CLS_ClientDAL clientDAO = new CLS_ClientDAL();
                return clientDAO.GetAll();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_Articulo69DAL.GetClients: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Tells whether the RFC belongs to an active supplier or client. The supplier book is
        /// checked first, so an RFC that is in both returns "Proveedores". An empty string is
        /// returned when neither matches, when neither book resolves and also on any exception, so
        /// callers cannot tell an error from no match.
        /// </summary>
        public string ValidarOrigenRFC(string RFC)
        {
            string LocalOrigen = string.Empty;
            DataTable dt = new DataTable();
            string HeaderTableNameSupplier = string.Empty;
            string HeaderTableNameClient = string.Empty;

            try
            {
                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableNameSupplier = mtoArticulo69.GetHeaderTableName("eSupplier");
                HeaderTableNameClient = mtoArticulo69.GetHeaderTableName("eClient");

                if (!string.IsNullOrEmpty(HeaderTableNameSupplier))
                {
                    dt = SqlHelper.ExecuteDatatable(
                        string.Format("select * from {0} where num_doc>0 and  rfc='{1}'", HeaderTableNameSupplier, EscapeSql(RFC)), ConnectionString);

                    if (dt != null && dt.Rows.Count > 0)
                    {
                        return "Proveedores";
                    }
                }

                if (!string.IsNullOrEmpty(HeaderTableNameClient))
                {
                    dt = SqlHelper.ExecuteDatatable(
                        string.Format("select * from {0} where num_doc>0 and rfc='{1}';", HeaderTableNameClient, EscapeSql(RFC)), ConnectionString);

                    if (dt != null && dt.Rows.Count > 0)
                    {
                        return "Clientes";
                    }
                }

                return string.Empty;
            }
            catch (Exception)
            { return string.Empty; }
        }

        /// <summary>
        /// Cursor listing like the four-argument GetListaRFC, with the RFC set further limited to
        /// the comma list; a null or empty list becomes one empty literal. As there, the date and
        /// origin filters pick the RFCs, and each RFC contributes its newest row by FHA_ALTA.
        /// </summary>
        public DataTable GetListaRFC(string FHAINI, string FHAFIN, string Campo, string Origen, string ListaRFC)
        {
            DataTable dt = new DataTable();
            StringBuilder cons = new StringBuilder();
            string FechaWhere = string.Empty;
            string OrigenWhere = string.Empty;
            string RFCIn = string.Empty;

            try
            {
                if (Campo == "Todos")
                {
                    FechaWhere = " ";

                    if (Origen == "Todos")
                    { OrigenWhere = " "; }
                    else
                    { OrigenWhere = string.Format(" and origen ='{0}'", EscapeSql(Origen)); }
                }
                else
                {
                    FechaWhere = string.Format(" and dateadd(dd, datediff(dd, 0, {0}), 0) BETWEEN dateadd(dd, datediff(dd, 0, '{1}'), 0) and dateadd(dd, datediff(dd, 0, '{2}'), 0)", QuoteSqlIdentifier(Campo), EscapeSql(FHAINI), EscapeSql(FHAFIN));
                    if (Origen == "Todos")
                    { OrigenWhere = " "; }
                    else
                    { OrigenWhere = string.Format(" and origen ='{0}'", EscapeSql(Origen)); }
                }

                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);
                string Articulo69DiHeaderName = mtoArticulo69.GetHeaderTableName("Digitalizador_Articulo69");

                if (string.IsNullOrEmpty(ListaRFC))
                {
                    ListaRFC = "''";
                }

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    cons.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    cons.AppendLine(string.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =0", Articulo69DiHeaderName));
                    cons.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),[Message] nvarchar(max),Persona nvarchar(1000),FechaInicial nvarchar(100),FechaPublicacion nvarchar(100),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");


                    cons.AppendLine("declare @ID int");
                    cons.AppendLine("declare @RFC nvarchar(30)");
                    cons.AppendLine("set @ID =0");
                    cons.AppendLine("set @RFC =''");

                    cons.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    cons.AppendLine(string.Format("SELECT distinct rfc from {0} where num_doc>0 and rfc in({1}) {2} {3}", HeaderTableName, ToSqlInList(ListaRFC), FechaWhere, OrigenWhere));

                    cons.AppendLine("OPEN #ListaNegra  ");
                    cons.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    cons.AppendLine("INTO @RFC");
                    cons.AppendLine("WHILE @@FETCH_STATUS = 0  ");
                    cons.AppendLine("BEGIN  ");
                    cons.AppendLine("insert into #Articulo69 ");
                    cons.AppendLine("select top 1 A69.num_doc,A69.rfc,A69.RazonSocial, A69.Tipo,A69.IsArticulo69,");
                    cons.AppendLine("A69.EstatusInvestigacion,A69.[Message],A69.Persona,A69.FechaInicial,A69.FechaPublicacion,A69.Origen,0,Dc.Adjunto");
                    cons.AppendLine(string.Format("from {0} A69", HeaderTableName));
                    cons.AppendLine(string.Format("left outer join  #DocDi Dc on A69.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC "));
                    cons.AppendLine(string.Format("where num_doc >0 and A69.RFC =@RFC order by A69.FHA_ALTA desc"));
                    cons.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    cons.AppendLine("END");
                    cons.AppendLine("CLOSE #ListaNegra");
                    cons.AppendLine("DEALLOCATE #ListaNegra ");
                    cons.AppendLine("select ID,RFC,RazonSocial,Tipo,IsArticulo69,EstatusInvestigacion,[Message],Persona,cast ((FechaInicial) as date )as FechaInicial,cast((FechaPublicacion) as date) as FechaPublicacion,Origen,Marcar,Adjuntos  from #Articulo69 ");
                    cons.AppendLine("order by ID,Origen");

                    cons.AppendLine("drop table #Articulo69");
                    cons.AppendLine("drop table #DocDi");
                    dt = SqlHelper.ExecuteDatatable(cons.ToString(), ConnectionString);
                    return dt;
                }
                else
                    return dt;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        public int DeleteByRFC(string RFC)
        {
            try
            {
                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(
                    string.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC >0 and RFC='{1}';", HeaderTableName, EscapeSql(RFC)), ConnectionString));
                }

                return int.MinValue; ;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// The sense is inverted: every active row whose RFC is NOT in the list is soft-deleted, so
        /// the list names the RFCs to keep. Example: with rows for A, B and C and the list A,C,
        /// only B's rows are negated.
        /// </summary>
        public int DeleteByListRFC(string RFCs)
        {
            try
            {
                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(
                    string.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC >0 and not RFC in ({1});", HeaderTableName, ToSqlInList(RFCs)), ConnectionString, 999));
                }

                return int.MinValue; ;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Installs the fn_Articulo69_EstatusRFC function from the embedded resource. When the
        /// existence check reports that it is already present, every CREATE FUNCTION in the text
        /// becomes ALTER FUNCTION, so running it again updates the function instead of failing on a
        /// duplicate.
        /// </summary>
        public int CreateSqlFunctionArticulo69_EstatusRFC()
        {
            try
            {
                string sqlProcedimiento = Resources.fn_Articulo69_EstatusRFC;

                if (SqlHelper.StoreProcedureExists("fn_Articulo69_EstatusRFC"))
                {
                    sqlProcedimiento = sqlProcedimiento.Replace("CREATE FUNCTION", "ALTER FUNCTION");
                }

                return SqlHelper.ExecuteNonQuery(sqlProcedimiento, ConnectionString);
            }
            catch (Exception ex) { throw new Exception(string.Format("CreateSqlFunctionArticulo69_EstatusRFC: {0}", ex.Message)); }
        }

        /// <summary>
        /// Renames old investigation status values on active rows in one batch: Pendiente to En
        /// Plazo, En Proceso to Presentado, Finalizado to Resolución positiva and Remover Estatus
        /// to Resolución negativa. No new value equals an old one, so the order of the four
        /// statements does not matter and a second run changes nothing. BookName is used directly
        /// as the table name, without resolving the book.
        /// </summary>
        public void ActualizacionNuevosEstatus()
        {
            SqlHelper.ExecuteScalar(
                string.Format("UPDATE {0} SET EstatusInvestigacion = {1} WHERE EstatusInvestigacion = {2} and NUM_DOC>0;", BookName, "'En Plazo'", "'Pendiente'") +
                string.Format("UPDATE {0} SET EstatusInvestigacion = {1} WHERE EstatusInvestigacion = {2} and NUM_DOC>0;", BookName, "'Presentado'", "'En Proceso'") +
                string.Format("UPDATE {0} SET EstatusInvestigacion = {1} WHERE EstatusInvestigacion = {2} and NUM_DOC>0;", BookName, "'Resolución positiva'", "'Finalizado'") +
                string.Format("UPDATE {0} SET EstatusInvestigacion = {1} WHERE EstatusInvestigacion = {2} and NUM_DOC>0;", BookName, "'Resolución negativa'", "'Remover Estatus'")
                , ConnectionString, 999);
        }

        /// <summary>
        /// Despite the parameter's name, the list holds NUM_DOC values. The selected rows are
        /// reduced to one per RFC and origin as in GetListaRFC, and only rows with a non-empty
        /// EstatusInvestigacion are returned. FechaActualizacion is FHA_CAMBIO, or FHA_ALTA when
        /// that is null.
        /// </summary>
        public DataTable GetListaRFCById(string ListaRFC)
        {
            DataTable dt = new DataTable();
            StringBuilder cons = new StringBuilder();
            try
            {
                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);
                string Articulo69DiHeaderName = mtoArticulo69.GetHeaderTableName("Digitalizador_Articulo69");

                if (string.IsNullOrEmpty(ListaRFC))
                {
                    ListaRFC = "''";
                }

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    cons.Clear();
                    cons.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),FechaInicial nvarchar(100),Origen nvarchar(50),FechaActualizacion Nvarchar(50))");
                    cons.AppendLine("");
                    cons.AppendLine("insert into #Articulo69 ");
                    cons.AppendLine("select A69.num_doc,A69.rfc,A69.RazonSocial,A69.Tipo,A69.IsArticulo69,");
                    cons.AppendLine("A69.EstatusInvestigacion,A69.FechaInicial,A69.Origen, IIF(A69.FHA_CAMBIO is null,A69.FHA_ALTA,A69.FHA_CAMBIO)");
                    cons.AppendLine("from RFCArticulo69 A69");
                    cons.AppendLine(string.Format("where num_doc > 0 and NUM_DOC in ({0})", ToSqlInList(ListaRFC)));
                    cons.AppendLine("");

                    cons.AppendLine("-- RFCs duplicados");
                    cons.AppendLine("select rfc, origen, max(fechainicial) as FechaInicial into #Duplicados from #Articulo69 ");
                    cons.AppendLine("where rfc in (SELECT RFC FROM #Articulo69 GROUP BY RFC HAVING COUNT(RFC)>1) group by rfc, origen");

                    cons.AppendLine("");

                    cons.AppendLine(" -- Registros que salvaremos, la fecha de inicio mas reciente de la publicacion");
                    cons.AppendLine("select d.rfc, d.origen, d.fechainicial, a.Id");
                    cons.AppendLine("into #Salvados");
                    cons.AppendLine("from #Duplicados d left outer join #Articulo69 a on (a.rfc = d.rfc and a.Origen = d.Origen and a.FechaInicial = a.FechaInicial and a.Id in (select top 1 x.id from #Articulo69 x where x.rfc = d.RFC and x.Origen = d.Origen and x.FechaInicial = d.FechaInicial))");
                    cons.AppendLine("order by d.RFC, d.Origen, d.FechaInicial");
                    cons.AppendLine("");

                    cons.AppendLine("-- Boramos los registros duplicados");
                    cons.AppendLine("delete #Articulo69");
                    cons.AppendLine("where RFC in (SELECT a.RFC FROM #Articulo69 a GROUP BY a.RFC HAVING COUNT(a.RFC)>1)");
                    cons.AppendLine("and ID not in (select s.Id from #Salvados s)");
                    cons.AppendLine("");
                    cons.AppendLine("-- Resultado Final...");

                    cons.AppendLine("select ID, RFC, RazonSocial, Tipo, IsArticulo69, EstatusInvestigacion, cast((FechaInicial) as date) as FechaInicial, Origen,cast((FechaActualizacion) as date) as FechaActualizacion from #Articulo69 ");
                    // A null status is dropped too, since NULL <> '' is not true in T-SQL.
                    cons.AppendLine("where EstatusInvestigacion <> ''");
                    cons.AppendLine("order by RFC");
                    cons.AppendLine("");

                    cons.AppendLine("drop table #Articulo69");
                    cons.AppendLine("drop table #Duplicados ");
                    cons.AppendLine("drop table #Salvados");

                    dt = SqlHelper.ExecuteDatatable(cons.ToString(), ConnectionString);
                    return dt;
                }
                else
                    return dt;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Status history list: every active row with a non-empty EstatusInvestigacion, reduced to
        /// one per RFC and origin. FechaInicialCorregida is loaded into the FechaInicial column.
        /// The duplicate reduction therefore keeps the row with the greatest corrected date, and
        /// that corrected date is what the caller receives as FechaInicial.
        /// </summary>
        public DataTable GetLista_RFCHistorialEstatus()
        {
            DataTable dt = new DataTable();
            StringBuilder cons = new StringBuilder();
            try
            {
                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);
                string Articulo69DiHeaderName = mtoArticulo69.GetHeaderTableName("Digitalizador_Articulo69");
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    cons.Clear();
                    cons.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),FechaInicial nvarchar(100),Origen nvarchar(50),FechaActualizacion Nvarchar(50))");
                    cons.AppendLine("");
                    cons.AppendLine("insert into #Articulo69 ");
                    cons.AppendLine("select A69.num_doc,A69.rfc,A69.RazonSocial,A69.Tipo,A69.IsArticulo69,");
                    cons.AppendLine("A69.EstatusInvestigacion,A69.FechaInicialCorregida,A69.Origen, CASE WHEN A69.FHA_CAMBIO is null THEN A69.FHA_ALTA ELSE A69.FHA_CAMBIO END");
                    cons.AppendLine("from RFCArticulo69 A69");
                    cons.AppendLine("where num_doc > 0 and ISNULL(A69.EstatusInvestigacion,'')<>''");
                    cons.AppendLine("");
                    cons.AppendLine("-- RFCs duplicados");
                    cons.AppendLine("select rfc, origen, max(fechainicial) as FechaInicial into #Duplicados from #Articulo69 ");
                    cons.AppendLine("where rfc in (SELECT RFC FROM #Articulo69 GROUP BY RFC HAVING COUNT(RFC)>1) group by rfc, origen");
                    cons.AppendLine("");
                    cons.AppendLine(" -- Registros que salvaremos, la fecha de inicio mas reciente de la publicacion");
                    cons.AppendLine("select d.rfc, d.origen, d.fechainicial, a.Id");
                    cons.AppendLine("into #Salvados");
                    cons.AppendLine("from #Duplicados d left outer join #Articulo69 a on (a.rfc = d.rfc and a.Origen = d.Origen and a.FechaInicial = a.FechaInicial and a.Id in (select top 1 x.id from #Articulo69 x where x.rfc = d.RFC and x.Origen = d.Origen and x.FechaInicial = d.FechaInicial))");
                    cons.AppendLine("order by d.RFC, d.Origen, d.FechaInicial");
                    cons.AppendLine("");

                    cons.AppendLine("-- Boramos los registros duplicados");
                    cons.AppendLine("delete #Articulo69");
                    cons.AppendLine("where RFC in (SELECT a.RFC FROM #Articulo69 a GROUP BY a.RFC HAVING COUNT(a.RFC)>1)");
                    cons.AppendLine("and ID not in (select s.Id from #Salvados s)");
                    cons.AppendLine("");
                    cons.AppendLine("-- Resultado Final...");

                    cons.AppendLine("select ID, RFC, RazonSocial, Tipo, IsArticulo69, EstatusInvestigacion, cast((FechaInicial) as date) as FechaInicial, Origen,cast((FechaActualizacion) as date) as FechaActualizacion from #Articulo69 ");
                    cons.AppendLine("where EstatusInvestigacion <> ''");
                    cons.AppendLine("order by RFC");
                    cons.AppendLine("");

                    cons.AppendLine("drop table #Articulo69");
                    cons.AppendLine("drop table #Duplicados ");
                    cons.AppendLine("drop table #Salvados");

                    dt = SqlHelper.ExecuteDatatable(cons.ToString(), ConnectionString, 999);
                    return dt;
                }
                else
                    return dt;
            }
            catch (Exception ex)
            { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Runs the whole blacklist refresh and reports progress through CallBack with StepCustom
        /// "MensajeAlSplash", then "TerminoProceso" on success. Failures are not rethrown; they are
        /// written to the console and sent as "ErrorEnProceso" with the message. Each list is
        /// described by one string of four pipe-separated fields: local file name, staging table,
        /// article (69 or 69B) and the CLS_ConfigListasNegrasInfo property that holds its URL.
        /// </summary>
        public void LoadBlacklistIndividual(CLS_BackgroundCallBack CallBack)
        {
            string Archivo = "";
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "MensajeAlSplash", MssgGral = "Revisamos si existe las tablas" });
                // The resource script makes sure the staging tables exist before any of them is
                // truncated or filled.
                CreateTablesln();
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "MensajeAlSplash", MssgGral = "Cargamos la configuracion" });

                // Fifteen lists, eleven for article 69 and four for 69-B. The fourth field must
                // name an existing property of CLS_ConfigListasNegrasInfo, because
                // DeleteAndDownloadFiles reads it by reflection.
                List<string> ArchivosL = new List<string>();
                ArchivosL.Add("cancelados.csv|fileCancelados|69|Cancelados");
                ArchivosL.Add("condonadosMultas.csv|fileCondonadosMultas|69|CondonadosMultas");
                ArchivosL.Add("condonadosMercantil.csv|fileCondonadosMercantil|69|CondonadosConcursoMercantil");
                ArchivosL.Add("condonadosRecargos.csv|fileCondonadosRecargos|69|CondonadosRecargos");
                ArchivosL.Add("condonadosDecreto.csv|fileCondonadosDecreto|69|CondonadosDecreto");
                ArchivosL.Add("retornoInversiones.csv|fileRetornoInversiones|69|RetornoInversiones");
                ArchivosL.Add("exigibles.csv|fileExigibles|69|Exigibles");
                ArchivosL.Add("firmes.csv|fileFirmes|69|Firmes");
                ArchivosL.Add("noLocalizados.csv|fileNoLocalizados|69|NoLocalizados");
                ArchivosL.Add("sentencias.csv|fileSentencias|69|Sentencias");
                ArchivosL.Add("eliminados.csv|fileEliminados|69|Eliminados");
                ArchivosL.Add("Definitivos.csv|fileDefinitivos|69B|Definitivos");
                ArchivosL.Add("Desvirtuados.csv|fileDesvirtuados|69B|Desvirtuados");
                ArchivosL.Add("Presuntos.csv|filePresuntos|69B|Presuntos");
                ArchivosL.Add("SentenciasFavorables.csv|fileSentenciasFavorables|69B|SentenciasFavorables");
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "MensajeAlSplash", MssgGral = "Estructura de las tablas" });
                // Adds the columns of Dt_Totales and Dt_Pruebas, which ProcessFiles fills. On a
                // second run with the same instance these columns already exist and Columns.Add
                // throws, so each instance performs this refresh once.
                EstructuraResult69B();
                EstructuraTablaPruebas();
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "MensajeAlSplash", MssgGral = "Descargamos los archivos" });
                string PathFiles = $"{Environment.CurrentDirectory}\\TEMP\\Articulo69\\Files\\";
                string PathHistorial = $"{Environment.CurrentDirectory}\\TEMP\\Articulo69\\Historial\\";
                Directory.CreateDirectory(PathFiles);
                Directory.CreateDirectory(PathHistorial);

                // All downloads finish before any file is parsed, so the zip archive below holds a
                // complete set. Each call also reloads ConfigLN from settings.
                foreach (string File in ArchivosL)
                {
                    DeleteAndDownloadFiles(PathFiles, File);
                }

                // These calls need ConfigLN, which only the downloads load. They must also come
                // before ProcessFiles, which stamps these values into FHA_CAMBIO_SAT.
                FechaPublicacionSAT_69B = VerificarFechaActualizaionSAT(ConfigLN.URLCatalogo69B, "Listado69B");
                FechaPublicacionSAT_69 = VerificarFechaActualizaionSAT(ConfigLN.URLCatalogo69, "Listado69");


                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "MensajeAlSplash", MssgGral = "Comprimir Archivos" });
                using (var zip = new Ionic.Zip.ZipFile())
                {
                    // The archive goes to the history folder under a name of the form
                    // LN-yyyyMMdd-HHmmss, built from separate reads of DateTime.Now.
                    zip.AddDirectory(PathFiles);
                    //comprimimos el directorio.
                    zip.Save($"{PathHistorial}LN-{DateTime.Now.Year}{DateTime.Now.Month.ToString("D2")}{DateTime.Now.Day.ToString("D2")}-{DateTime.Now.Hour.ToString("D02")}{DateTime.Now.Minute.ToString("D2")}{DateTime.Now.Second.ToString("D2")}.zip");
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "MensajeAlSplash", MssgGral = "Procesando archivos" });
                // Files are parsed in list order, and each one truncates and refills its own
                // staging table.
                foreach (string File in ArchivosL)
                {
                    ProcessFiles(PathFiles, File);
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "MensajeAlSplash", MssgGral = "Importando a BD..." });
                // Merges the staging tables using the UpdateOrInsertLN script. The ErrMessage it
                // returns is not inspected here.
                InsertOrUpdateLN();

                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "TerminoProceso", MssgGral = "Proceso de actualización terminado correctamente." });
            }
            catch (Exception ex)
            {
                // When the failure came from ProcessFiles, the message already names the file and
                // the RFC being read.
                string Msg = string.Format("CLS_ListanegraBAL.SaveIndividual: {0}; {1}", ex.Message, Archivo);
                Console.WriteLine(Msg);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ErrorEnProceso", MssgError = Msg });
            }
        }


        /// <summary>
        /// Downloads one list. It reloads settings, reads the URL from the ConfigLN property named
        /// by the fourth field, deletes any previous local copy and saves the new file as path plus
        /// the first field. Example: "firmes.csv|fileFirmes|69|Firmes" downloads ConfigLN.Firmes to
        /// path\firmes.csv. An unknown property name leaves prop null and throws.
        /// </summary>
        private void DeleteAndDownloadFiles(string path, string file)
        {
            try
            {
                string minutosCadRequestFile = Settings.Default.ToString();

                ConfigLN = LoadConfigLN(); //cargar archivo de propiedades

                string[] Archivo = file.Split('|');
                string localFile = Archivo[0];

                Type type = ConfigLN.GetType();
                PropertyInfo prop = type.GetProperty(Archivo[3]);
                var value = prop.GetValue(ConfigLN, null);
                string RemoteFile = prop.GetValue(ConfigLN, null).ToString();

                string ArchivoOrigen = @path + localFile;


                if (File.Exists(ArchivoOrigen))
                {
                    File.Delete(ArchivoOrigen);
                }


                // A single attempt with no retry; a failed download stops the whole refresh
                // through the caller's catch.
                WebClient InicializarDescarga = new WebClient();
                InicializarDescarga.DownloadFile(RemoteFile, path + localFile);

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Runs the script_CreateTablesLN resource on ConnectionString; what it creates is defined
        /// in that script.
        /// </summary>
        private void CreateTablesln()
        {
            try
            {
                string sql_createTables = Resources.script_CreateTablesLN.ToString();
                SqlHelper.ExecuteNonQuery(sql_createTables, ConnectionString);
            }
            catch (Exception ex) { throw new Exception(string.Format("CreateTablesln: {0}", ex.Message)); }
        }
        /// <summary>
        /// Tries the download up to three times and swallows each failure. After three failures it
        /// returns without an error, so a caller can tell success from failure only by checking the
        /// file.
        /// </summary>
        private void ExecDownload(string url, string path)
        {
            try
            {
                bool sucess = false;
                int attemps = 3;
                WebClient client = new WebClient();
                while (sucess == false && attemps > 0)
                {
                    try
                    {
                        client.DownloadFile(url, path);
                        sucess = true;
                    }
                    catch (Exception)
                    {
                        attemps -= 1;
                    }
                }
            }
            catch (Exception ex) { throw new Exception(string.Format("ExecDownload: {0}", ex.Message)); }
        }

        /// <summary>
        /// Copies every list URL, both catalogue URLs, the temporary path and the e-mail list from
        /// application settings into a new object. The object is stored in the ConfigLN field as
        /// well as returned. Any failure becomes a generic configuration error without the original
        /// message.
        /// </summary>
        private CLS_ConfigListasNegrasInfo LoadConfigLN()
        {
            try
            {
                ConfigLN = new CLS_ConfigListasNegrasInfo();
                ConfigLN.Listado69B = Properties.Settings.Default.Listado69B;
                ConfigLN.Listado69 = Properties.Settings.Default.Listado69;
                ConfigLN.Cancelados = Properties.Settings.Default.Cancelados;
                ConfigLN.CondonadosMultas = Properties.Settings.Default.CondonadosMultas;
                ConfigLN.CondonadosConcursoMercantil = Properties.Settings.Default.CondonadosConcursoMercantil;
                ConfigLN.CondonadosRecargos = Properties.Settings.Default.CondonadosRecargos;
                ConfigLN.CondonadosDecreto = Properties.Settings.Default.CondonadosDecreto;
                ConfigLN.RetornoInversiones = Properties.Settings.Default.RetornoInversiones;
                ConfigLN.Exigibles = Properties.Settings.Default.Exigibles;
                ConfigLN.Firmes = Properties.Settings.Default.Firmes;
                ConfigLN.NoLocalizados = Properties.Settings.Default.NoLocalizados;
                ConfigLN.Sentencias = Properties.Settings.Default.Sentencias;
                ConfigLN.Eliminados = Properties.Settings.Default.Eliminados;
                ConfigLN.URLCatalogo69 = Properties.Settings.Default.URLCatalogo69;
                ConfigLN.Definitivos = Properties.Settings.Default.Definitivos;
                ConfigLN.Desvirtuados = Properties.Settings.Default.Desvirtuados;
                ConfigLN.Presuntos = Properties.Settings.Default.Presuntos;
                ConfigLN.SentenciasFavorables = Properties.Settings.Default.SentenciasFavorables;
                ConfigLN.URLCatalogo69B = Properties.Settings.Default.URLCatalogo69B;
                ConfigLN.TemporalPath = Properties.Settings.Default.TempPath;
                ConfigLN.EmailArticulo69 = Properties.Settings.Default.EmailArticulo69;
                return ConfigLN;
            }
            catch (Exception)
            {
                throw new Exception("Error al cargar la configuracion");
            }
        }

        /// <summary>
        /// Defines the summary columns that ProcessFiles fills and EnviarResultadosDescargas reads
        /// by name. It must run once before the first ProcessFiles call on this instance.
        /// </summary>
        public void EstructuraResult69B()
        {
            Dt_Totales.Columns.Add("Estatus", typeof(string));
            Dt_Totales.Columns.Add("Articulo", typeof(string));
            Dt_Totales.Columns.Add("Total", typeof(int));
            Dt_Totales.Columns.Add("TotalIndividual", typeof(int));
            Dt_Totales.Columns.Add("Dif_Descargados", typeof(int));
            Dt_Totales.Columns.Add("ColumnasBD", typeof(int));
            Dt_Totales.Columns.Add("ColumnasDoc", typeof(int));
            Dt_Totales.Columns.Add("Dif_Columnas", typeof(int));
            Dt_Totales.Columns.Add("ColumExtras", typeof(string));

        }

        /// <summary>
        /// Defines the sample table's columns. ProcessFiles adds one row per non-empty file, and
        /// EnviarResultadosDescargas works out a response and a result for each row.
        /// </summary>
        public void EstructuraTablaPruebas()
        {
            Dt_Pruebas.Columns.Add("Archivo", typeof(string));
            Dt_Pruebas.Columns.Add("Estatus", typeof(string));
            Dt_Pruebas.Columns.Add("Articulo", typeof(string));
            Dt_Pruebas.Columns.Add("RFC", typeof(string));
            Dt_Pruebas.Columns.Add("Respuesta", typeof(string));
            Dt_Pruebas.Columns.Add("Resultado", typeof(string));
        }

        /// <summary>
        /// Deletes the local copy named by the first field of a list descriptor, if it exists.
        /// </summary>
        private void DeleteFiles(string path, string file)
        {
            try
            {
                string[] Archivo = file.Split('|');
                string localFile = Archivo[0];

                string ArchivoOrigen = @path + localFile;


                if (File.Exists(ArchivoOrigen))
                {
                    File.Delete(ArchivoOrigen);
                }
            }
            catch (Exception ex) { throw new Exception(ex.Message); }

        }

        //**** Inicio Procesos de lectura CSV ***
        private void ProcessFiles(string path, string file)
        {
            // Each descriptor is split into file name, staging table and article type. The fourth
            // field, the settings property, is only needed for downloading.
            string[] Archivo = file.Split('|');
            string localFile = Archivo[0];
            string tablename = Archivo[1];
            string TipoLista = Archivo[2];
            string RFC = "";
            var Culture = new System.Globalization.CultureInfo("es-MX");
            try
            {
                var today = DateTime.Now;
                // The load date is today's short date text converted back with Convert.ToDateTime,
                // so FHA_ALTA and FHA_CAMBIO get today at midnight under the current culture.
                string fecha = today.ToShortDateString();

                // The staging table is emptied first, so each run replaces that list's previous
                // content.
                TruncateTable(tablename);
                DataTable DATATABLE_LN = new DataTable();
                string DATA_ARCHIVO = path + localFile;
                DataTable DATARAW_LN = ERROR.GetCSVFileData(DATA_ARCHIVO);

                // top(0) returns the destination's columns with no rows. Building rows on that
                // schema keeps the column order identical to the table's, which BulkIns'
                // positional mapping relies on.
                DATATABLE_LN = SqlHelper.ExecuteDatatable($"select top(0) * from {tablename}", ConnectionString);

                // Pads the parsed CSV to at least seven columns so that the reads up to index 6
                // never go out of range on short files. The indexes from 7 upward that three 69B
                // tables use are not padded.
                while (DATARAW_LN.Columns.Count < 7)
                {
                    DATARAW_LN.Columns.Add();
                }
                if (TipoLista == "69B")
                {
                    BookNameLista69B = tablename;
                    // The first comma-separated field of the first line, minus its first 27
                    // characters, becomes the document date stamped into FHA_CAMBIO_DOC. A shorter
                    // field makes Substring throw.
                    var csv_file = System.IO.File.ReadAllLines(DATA_ARCHIVO)[0].Split(new Char[] { ',' }, StringSplitOptions.RemoveEmptyEntries);

                    FechaPublicacionDOC_69B = csv_file[0].Substring(27);

                    foreach (DataRow DATARAWCSV_LN in DATARAW_LN.Rows)
                    {
                        // A line is kept only when its second cell is filled, does not contain
                        // "RFC" (which drops header lines) and is not the twelve-X placeholder
                        // literal.
                        if (!string.IsNullOrEmpty(DATARAWCSV_LN[1].ToString()) && !DATARAWCSV_LN[1].ToString().Contains("RFC") && DATARAWCSV_LN[1].ToString().Trim() != "XXXXXXXXXXXX")
                        {

                            DataRow DR = DATATABLE_LN.NewRow();

                            // This first cell is kept only to name the record in an error message;
                            // the RFC itself comes from the second cell.
                            RFC = DATARAWCSV_LN[0].ToString();

                            string fhasatpres = DATARAWCSV_LN[5].ToString();
                            string Nombre = DATARAWCSV_LN[2].ToString().Replace("'", "");



                            DR["FHA_ALTA"] = Convert.ToDateTime(fecha);
                            DR["USUARIO"] = "LORVAVEX";
                            DR["RFC"] = DATARAWCSV_LN[1].ToString();
                            DR["Nombre"] = Nombre;
                            DR["Tipo"] = DATARAWCSV_LN[3].ToString();
                            DR["Infosatpresunto"] = DATARAWCSV_LN[4].ToString();
                            DR["fhasatpresunto"] = fhasatpres;
                            DR["Infodofpresunto"] = DATARAWCSV_LN[6].ToString();
                            // Definitivos and Desvirtuados carry ten more cells from index 7, and
                            // SentenciasFavorables carries nine, mapping index 15 to
                            // fhadofsentenciafavorable with no Infosentenciafavorable2. Presuntos
                            // has no case and fills only the cells up to index 6.
                            switch (tablename)
                            {
                                case "fileDefinitivos":
                                    DR["fhasatdesvirtuaron"] = DATARAWCSV_LN[7].ToString();
                                    DR["Infodesvirtuaron"] = DATARAWCSV_LN[8].ToString();
                                    DR["fhadofdesvirtuaron"] = DATARAWCSV_LN[9].ToString();
                                    DR["Infodefinitivo"] = DATARAWCSV_LN[10].ToString();
                                    DR["fhasatdefinitivos"] = DATARAWCSV_LN[11].ToString();
                                    DR["fhadofdefinitivos"] = DATARAWCSV_LN[12].ToString();
                                    DR["Infosentenciafavorable"] = DATARAWCSV_LN[13].ToString();
                                    DR["fhasatsentenciafavorable"] = DATARAWCSV_LN[14].ToString();
                                    DR["Infosentenciafavorable2"] = DATARAWCSV_LN[15].ToString();
                                    DR["fhadofsentenciafavorable"] = DATARAWCSV_LN[16].ToString();
                                    break;
                                case "fileDesvirtuados":
                                    DR["fhasatdesvirtuaron"] = DATARAWCSV_LN[7].ToString();
                                    DR["Infodesvirtuaron"] = DATARAWCSV_LN[8].ToString();
                                    DR["fhadofdesvirtuaron"] = DATARAWCSV_LN[9].ToString();
                                    DR["Infodefinitivo"] = DATARAWCSV_LN[10].ToString();
                                    DR["fhasatdefinitivos"] = DATARAWCSV_LN[11].ToString();
                                    DR["fhadofdefinitivos"] = DATARAWCSV_LN[12].ToString();
                                    DR["Infosentenciafavorable"] = DATARAWCSV_LN[13].ToString();
                                    DR["fhasatsentenciafavorable"] = DATARAWCSV_LN[14].ToString();
                                    DR["Infosentenciafavorable2"] = DATARAWCSV_LN[15].ToString();
                                    DR["fhadofsentenciafavorable"] = DATARAWCSV_LN[16].ToString();
                                    break;
                                case "fileSentenciasFavorables":
                                    DR["fhasatdesvirtuaron"] = DATARAWCSV_LN[7].ToString();
                                    DR["Infodesvirtuaron"] = DATARAWCSV_LN[8].ToString();
                                    DR["fhadofdesvirtuaron"] = DATARAWCSV_LN[9].ToString();
                                    DR["Infodefinitivo"] = DATARAWCSV_LN[10].ToString();
                                    DR["fhasatdefinitivos"] = DATARAWCSV_LN[11].ToString();
                                    DR["fhadofdefinitivos"] = DATARAWCSV_LN[12].ToString();
                                    DR["Infosentenciafavorable"] = DATARAWCSV_LN[13].ToString();
                                    DR["fhasatsentenciafavorable"] = DATARAWCSV_LN[14].ToString();
                                    DR["fhadofsentenciafavorable"] = DATARAWCSV_LN[15].ToString();
                                    break;
                            }

                            DR["Descargado"] = false;
                            DR["Eliminado"] = false;
                            DR["FHA_CAMBIO"] = Convert.ToDateTime(fecha);
                            // Both publication stamps must be set before this point: the catalogue
                            // date comes from LoadBlacklistIndividual and the document date from
                            // this file's first line.
                            DR["FHA_CAMBIO_SAT"] = FechaPublicacionSAT_69B;
                            DR["FHA_CAMBIO_DOC"] = FechaPublicacionDOC_69B;
                            DATATABLE_LN.Rows.Add(DR);
                        }
                    }

                    dt_lista69b = DATATABLE_LN;
                    if (DATATABLE_LN != null && DATATABLE_LN.Rows.Count > 0)
                    {
                        BulkIns(DATATABLE_LN, tablename);

                    }


                }

                else if (TipoLista == "69")
                {

                    foreach (DataRow DATARAWCSV_LN in DATARAW_LN.Rows)
                    {
                        // Article 69 lines are kept when the fourth cell, Tipo, is filled and does
                        // not contain "SUPUESTO" (which drops header lines), and the first cell is
                        // not the placeholder literal.
                        if (!string.IsNullOrEmpty(DATARAWCSV_LN[3].ToString()) && !DATARAWCSV_LN[3].ToString().Contains("SUPUESTO") && DATARAWCSV_LN[0].ToString().Trim() != "XXXXXXXXXXXX")
                        {
                            DataRow DR = DATATABLE_LN.NewRow();

                            string fhaini = DATARAWCSV_LN[4].ToString();
                            string Nombre = DATARAWCSV_LN[1].ToString().Replace("'", "");

                            DR["FHA_ALTA"] = Convert.ToDateTime(fecha);
                            DR["USUARIO"] = "LORVAVEX";
                            DR["RFC"] = DATARAWCSV_LN[0].ToString();
                            DR["Nombre"] = Nombre;
                            DR["Tipo"] = DATARAWCSV_LN[3].ToString();
                            DR["Persona"] = DATARAWCSV_LN[2].ToString();
                            DR["FechaIni"] = fhaini;
                            DR["Monto"] = DATARAWCSV_LN[5].ToString();

                            // Any failure assigning FechaPub, such as text the column type
                            // rejects, is ignored and leaves the column unset for that row.
                            try
                            {
                                DR["FechaPub"] = DATARAWCSV_LN[6].ToString();
                            }
                            catch { }
                            DR["Eliminado"] = false;
                            DR["Descargado"] = false;
                            DR["FHA_CAMBIO"] = Convert.ToDateTime(fecha);
                            DR["FHA_CAMBIO_SAT"] = FechaPublicacionSAT_69;
                            DR["FHA_CAMBIO_DOC"] = "";

                            DATATABLE_LN.Rows.Add(DR);
                        }
                    }

                    if (DATATABLE_LN != null && DATATABLE_LN.Rows.Count > 0)
                    {
                        BulkIns(DATATABLE_LN, tablename);
                    }
                }

                // The summary work runs for every file, whether it produced rows or not.
                DataRow row = Dt_Totales.NewRow();
                Totales69 += DATATABLE_LN.Rows.Count;
                if (DATATABLE_LN.Rows.Count > 0)
                {
                    // Picks one random parsed row per file as a spot check.
                    // EnviarResultadosDescargas later compares the sampled Tipo and RFC.
                    Random random = new Random();
                    int randomNumber = random.Next(0, DATATABLE_LN.Rows.Count);
                    string estatus = DATATABLE_LN.Rows[randomNumber]["Tipo"].ToString();
                    DataRow RowPruebas = Dt_Pruebas.NewRow();
                    RowPruebas["Archivo"] = localFile;
                    RowPruebas["Estatus"] = estatus;
                    RowPruebas["Articulo"] = TipoLista;
                    RowPruebas["RFC"] = DATATABLE_LN.Rows[randomNumber]["RFC"].ToString();
                    RowPruebas["Respuesta"] = "";
                    RowPruebas["Resultado"] = "";

                    Dt_Pruebas.Rows.Add(RowPruebas);
                }

                // Article 69 files compare their first line with the table. 69B files use the
                // third line, because VerificarColumnasDocAndBD reads Fila lines and counts the
                // last one.
                List<string> Columnas;
                if (TipoLista == "69")
                {
                    Columnas = VerificarColumnasDocAndBD(DATA_ARCHIVO, 0, tablename);
                }
                else
                {
                    Columnas = VerificarColumnasDocAndBD(DATA_ARCHIVO, 3, tablename);
                }


                // The staging table name is stored as Estatus, and the mail strips the 'file'
                // prefix for 69 rows only. Total and TotalIndividual both hold the parsed row
                // count and Dif_Descargados is always 0, so in this table only Dif_Columnas can
                // raise the alert flag.
                row["Estatus"] = tablename;
                row["Articulo"] = TipoLista;
                row["Total"] = DATATABLE_LN.Rows.Count;
                row["TotalIndividual"] = DATATABLE_LN.Rows.Count;
                row["Dif_Descargados"] = 0;
                row["ColumnasBD"] = Columnas[0];
                row["ColumnasDoc"] = Columnas[1];
                row["Dif_Columnas"] = Columnas[2];
                row["ColumExtras"] = Columnas[3];

                Dt_Totales.Rows.Add(row);

                DATATABLE_LN.Dispose();

            }
            catch (Exception ex) { throw new Exception("Process File " + localFile + ": regitro: " + RFC + ex.Message); }
        }

        //**** Fin Procesos de lectura CSV ***


        public void EnviarResultadosDescargas(string Msg, List<string> ListArchivos)
        {
            // Builds and sends the HTML results mail from the Dt_Totales, Dt_Pruebas and ConfigLN
            // state left by a refresh on this same instance, so it must run after
            // LoadBlacklistIndividual. Msg carries an import error and is empty on success. The
            // subject starts with "Alerta " when any summary row has a non-zero difference, when
            // any spot check is Incorrecto or when Msg is not empty.
            try
            {
                // Rows are split by the Articulo column into the article 69 and 69-B tables of the
                // mail.
                DataRow[] rows69 = Dt_Totales.Select("Articulo='69'");
                DataRow[] rows69B = Dt_Totales.Select("Articulo='69B'");
                string Tabla69 = string.Empty;
                string Tabla69B = string.Empty;
                string TablaVerificacion = string.Empty;
                string strMsgGral = string.Empty;
                bool MensajeError = false;

                StringBuilder result = new StringBuilder();
                foreach (DataRow row in rows69)
                {
                    result.AppendFormat("<TR>{0}", Environment.NewLine);
                    result.AppendFormat("<TD WIDTH=150>{0}</TD>{1}", row["Estatus"].ToString().Replace("file", ""), Environment.NewLine);
                    result.AppendFormat("<TD WIDTH=150>{0}</TD>{1}", row["Total"].ToString(), Environment.NewLine);
                    result.AppendFormat("<TD WIDTH=150>{0}</TD>{1}", row["TotalIndividual"].ToString(), Environment.NewLine);
                    result.AppendFormat("<TD WIDTH=95>{0}</TD>{1}", row["Dif_Descargados"].ToString(), Environment.NewLine);
                    result.AppendFormat("<TD WIDTH=107>{0}</TD>{1}", row["ColumnasBD"].ToString(), Environment.NewLine);
                    result.AppendFormat("<TD WIDTH=107>{0}</TD>{1}", row["ColumnasDoc"].ToString(), Environment.NewLine);
                    result.AppendFormat("<TD WIDTH=82>{0}</TD>{1}", row["Dif_Columnas"].ToString(), Environment.NewLine);
                    result.AppendFormat("<TD WIDTH=200>{0}</TD>{1}", row["ColumExtras"].ToString(), Environment.NewLine);
                    result.AppendFormat("</TR>{0}", Environment.NewLine);

                    // Any non-zero download or column difference marks the mail as an alert.
                    if (row["Dif_Descargados"].ToString() != "0" || row["Dif_Columnas"].ToString() != "0")
                    {
                        if (!MensajeError)
                        {
                            MensajeError = true;
                        }
                    }
                }


                Tabla69 = result.ToString();

                result = new StringBuilder();

                foreach (DataRow row in rows69B)
                {
                    result.AppendFormat("<TR>{0}", Environment.NewLine);
                    result.AppendFormat("<TD WIDTH=114>{0}</TD>{1}", row["Estatus"].ToString(), Environment.NewLine);
                    result.AppendFormat("<TD WIDTH=100>{0}</TD>{1}", row["Total"].ToString(), Environment.NewLine);
                    result.AppendFormat("<TD WIDTH=130>{0}</TD>{1}", row["TotalIndividual"].ToString(), Environment.NewLine);
                    result.AppendFormat("<TD WIDTH=95>{0}</TD>{1}", row["Dif_Descargados"].ToString(), Environment.NewLine);
                    result.AppendFormat("<TD WIDTH=107>{0}</TD>{1}", row["ColumnasBD"].ToString(), Environment.NewLine);
                    result.AppendFormat("<TD WIDTH=107>{0}</TD>{1}", row["ColumnasDoc"].ToString(), Environment.NewLine);
                    result.AppendFormat("<TD WIDTH=82>{0}</TD>{1}", row["Dif_Columnas"].ToString(), Environment.NewLine);
                    result.AppendFormat("<TD WIDTH=200>{0}</TD>{1}", row["ColumExtras"].ToString(), Environment.NewLine);
                    result.AppendFormat("</TR>{0}", Environment.NewLine);

                    if (row["Dif_Descargados"].ToString() != "0" || row["Dif_Columnas"].ToString() != "0")
                    {
                        if (!MensajeError)
                        {
                            MensajeError = true;
                        }
                    }
                }

                Tabla69B = result.ToString();


                result = new StringBuilder();

                string Resp = string.Empty;
                string Resul = string.Empty;

                if (Dt_Pruebas.Rows.Count > 0)
                {
                    foreach (DataRow row in Dt_Pruebas.Rows)
                    {
                        result.AppendFormat("<TR>{0}", Environment.NewLine);
                        result.AppendFormat("<TD WIDTH=146>{0}</TD>{1}", row["Archivo"].ToString(), Environment.NewLine);
                        result.AppendFormat("<TD WIDTH=144>{0}</TD>{1}", row["Estatus"].ToString(), Environment.NewLine);
                        result.AppendFormat("<TD WIDTH=85>{0}</TD>{1}", row["Articulo"].ToString(), Environment.NewLine);
                        result.AppendFormat("<TD WIDTH=129>{0}</TD>{1}", row["RFC"].ToString(), Environment.NewLine);

                        // The spot check asks GetAriculo69 or GetArticulo69B for the RFC's status,
                        // depending on the article of the sampled file.
                        if (row["Articulo"].ToString() == "69")
                        {
                            Resp = GetAriculo69(row["RFC"].ToString());
                        }
                        else
                        {
                            Resp = GetArticulo69B(row["RFC"].ToString());
                        }


                        // For eliminados.csv the RFC is expected to have no status, so an empty
                        // answer is Correcto. For the other files, the answer must equal the
                        // sampled Tipo after trimming.
                        if (row["Archivo"].ToString() == "eliminados.csv")
                        {
                            Resul = Resp.Trim() == string.Empty ? "Correcto" : "Incorrecto";
                        }
                        else
                        {
                            Resul = Resp.Trim() == row["Estatus"].ToString().Trim() ? "Correcto" : "Incorrecto";
                        }


                        result.AppendFormat("<TD WIDTH=124>{0}</TD>{1}", Resp, Environment.NewLine);
                        result.AppendFormat("<TD WIDTH=92>{0}</TD>{1}", Resul, Environment.NewLine);

                        result.AppendFormat("</TR>{0}", Environment.NewLine);



                        if (Resul == "Incorrecto")
                        {
                            if (!MensajeError)
                            {
                                MensajeError = true;
                            }
                        }


                    }
                }
                TablaVerificacion = result.ToString();

                string ResultadofinalDes = "";
                // An empty Msg renders the success line. Any text renders in red and forces the
                // alert subject.
                if (string.IsNullOrEmpty(Msg))
                {
                    ResultadofinalDes = "<b>Resultados de Importacion: </b> <font color='#000099'><b>Importacion Satisfactoria.</b></font>";

                }
                else
                {
                    ResultadofinalDes = $"<b>Resultados de Importacion: </b> <font color='#FF0000'> <b>Error ({Msg})</b></font>";
                    MensajeError = true;

                }


                // The template placeholders @TituloEncabezado, @ResImp, @TituloB, @Titulo69,
                // @Row69, @RowB and @RowVer are filled by plain text substitution, so the row
                // fragments are inserted exactly as built.
                string HtmlResult = Properties.Resources.BodyListasNegrasResumen.Replace("@TituloEncabezado", "Tabla de diferencias en resultados de descargas e importacion de las lista negras 69 y 69B.");
                HtmlResult = HtmlResult.Replace("@ResImp", ResultadofinalDes);


                HtmlResult = HtmlResult.Replace("@TituloB", "Resumen Listado de contribuyentes (Artículo 69-B del Código Fiscal de la Federación)");

                HtmlResult = HtmlResult.Replace("@Titulo69", "Resumen Listado de contribuyentes (Artículo 69 del Código Fiscal de la Federación)");

                HtmlResult = HtmlResult.Replace("@Row69", Tabla69);
                HtmlResult = HtmlResult.Replace("@RowB", Tabla69B);
                HtmlResult = HtmlResult.Replace("@RowVer", TablaVerificacion);
                // The recipient setting is split on semicolons, and both the first address and the
                // whole list are passed to SendEmailMessage.
                var Emails = ConfigLN.EmailArticulo69.Split(';').ToList();
                if (Emails.Count > 0 && Emails != null)
                {

                    // SMTP settings come from the client configuration. When none is returned, the
                    // mail is skipped without an error.
                    var ClientConf = new General.CLS_ClientConfiguration();
                    var ConfigEstuder = ClientConf.GetConfig();

                    //Envio de Correo con resultados.
                    if (ConfigEstuder != null)
                    {
                        string subject = "Resumen de Diferencias en lista Negras";
                        string asunto = "Resumen de Diferencia de descargas de listas negras del articulo 69 y 69-B";
                        CLS_Email.SendEmailMessage(ConfigEstuder.SmtpServer, ConfigEstuder.SmtpPort, ConfigEstuder.SmtpLogin, ConfigEstuder.SmtpPass, Emails[0], MensajeError ? "Alerta " + subject : subject, Emails, MensajeError ? "Alerta " + asunto : asunto, HtmlResult);
                    }

                }

            }
            catch (Exception ex)
            {
                Msg = string.Format("CLS_ListanegraBAL.EnviarResultadosDescargas: {0}", ex.Message);
                Console.WriteLine(Msg);
                throw new Exception(string.Format("EnviarResultadosDescargas: {0}", Msg));
            }
        }


        /// <summary>
        /// Reads the catalogue page's update text. It removes "vinculo.html?page=" from the URL,
        /// downloads the page, writes it to a text file under ConfigLN.DescargasPath named after
        /// Articulo, scans that file line by line and then deletes it. Example: the line &lt;td
        /// class="auto-style2" &gt;Información actualizada al X.&lt;/td&gt; splits on '&gt;' into
        /// the tag and "Información actualizada al X.&lt;/td", and the second part reduces to X.
        /// </summary>
        public string VerificarFechaActualizaionSAT(string URL, string Articulo)
        {
            WebClient wc = new WebClient();
            var strFechaSAT = string.Empty;

            var sURL = URL.Replace("vinculo.html?page=", "");
            var html = wc.DownloadString(sURL);
            string file = $"{ConfigLN.DescargasPath}{Articulo}.txt";
            if (System.IO.File.Exists(file))
            {
                System.IO.File.Delete(file);
            }
            using (StreamWriter sw = System.IO.File.CreateText(file))
            {
                sw.WriteLine(html);
            }

            using (var sr = new System.IO.StreamReader(file))
            {
                var fin = false;
                // Reads until it finds the "Información actualizada" cell. If the page lacks that
                // cell, the loop ends at the end of the file and the date stays empty.
                while (!fin)
                {
                    var line = sr.ReadLine();
                    if (line == null) break;
                    if (line.Contains("<td class=\"auto-style2\" ") && line.Contains("Información actualizada"))
                    {
                        fin = true;
                        // Every period is removed, not just the last one, and only the text
                        // between the first and second '>' is used.
                        strFechaSAT = line.Split(new char[] { '>' }, StringSplitOptions.RemoveEmptyEntries)[1].ToString().Replace("Información actualizada al ", "").Replace(".", "").Replace("</td", "");
                    }
                }
            }
            if (System.IO.File.Exists(file))
            {
                System.IO.File.Delete(file);
            }

            return strFechaSAT;
        }

        /// <summary>
        /// Compares the number of non-empty comma-separated fields on one CSV line with the staging
        /// table's data column count. It returns four strings: table count, file count, difference,
        /// and the extra field names joined with ';' when the file has more. Fila 0 reads the first
        /// line; Fila n reads n lines, counts the last one and subtracts one from that count. The
        /// file is read as Windows-1252.
        /// </summary>
        public List<string> VerificarColumnasDocAndBD(string FilePath, int Fila, string BookNameP)
        {
            var DiffC = 0;
            var ColF = 0;
            int ColBD = 0;
            // A new instance counts the table columns, so the count uses the global connection
            // string that its constructor sets, not this instance's ConnectionString.
            CLS_Articulo69DAL AD = new CLS_Articulo69DAL();
            List<string> returnList = new List<string>();
            System.IO.StreamReader csvFile = new System.IO.StreamReader(FilePath, System.Text.Encoding.GetEncoding(1252));
            string[] Linea = { "" };
            string ColExtras = "";
            // ReadLine returns null when the file has fewer lines than needed, and Split on null
            // then throws NullReferenceException.
            if (Fila == 0)
            {
                Linea = csvFile.ReadLine().Split(new Char[] { ',' });
                foreach (var columna in Linea)
                {
                    if (!string.IsNullOrEmpty(columna))
                    {
                        ColF += 1;
                    }
                }
            }
            else
            {
                for (int i = 1; i <= Fila; i++)
                {
                    Linea = csvFile.ReadLine().Split(new Char[] { ',' });
                    if (Fila == i)
                    {
                        foreach (var columna in Linea)
                        {
                            if (!string.IsNullOrEmpty(columna))
                            {
                                ColF += 1;
                            }
                        }

                        ColF -= 1;
                    }
                }
            }

            csvFile.Close();
            ColBD = AD.TotalColumnasBD(BookNameP);
            DiffC = ColF - ColBD;

            returnList.Add(ColBD.ToString()); returnList.Add(ColF.ToString()); returnList.Add(DiffC.ToString());

            // Extra names are taken from index ColBD through ColF, and indexes past the end of the
            // line are skipped by the empty catch. Example: ColBD 5 and ColF 7 try fields 5, 6 and
            // 7. The index counts every field, empty ones included, while ColF counts only
            // non-empty ones.
            if (DiffC > 0)
            {
                for (int i = ColBD; i <= ColF; i++)
                {
                    try
                    {
                        ColExtras += RemoveSpecialCharacters(Linea[i].ToString()) + ";";
                    }
                    catch
                    {
                    }
                }
                // Drops the trailing ';' left by the loop.
                if (!string.IsNullOrWhiteSpace(ColExtras))
                {
                    ColExtras = ColExtras.Substring(0, ColExtras.Length - 1);
                }
            }
            returnList.Add(ColExtras);

            return returnList;
        }


        /// <summary>
        /// Encodes the text as ISO-8859-8, decodes those bytes as UTF-8 and then removes every
        /// character outside A-Z, a-z, 0-9 and underscore. Null, empty or blank input gives an
        /// empty string. Example: "Fecha Pub." gives "FechaPub".
        /// </summary>
        public string RemoveSpecialCharacters(string Str)
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(Str))
                {
                    byte[] tempBytes;
                    tempBytes = System.Text.Encoding.GetEncoding("ISO-8859-8").GetBytes(Str);
                    string arrstring = System.Text.Encoding.UTF8.GetString(tempBytes);

                    var regexItem = new System.Text.RegularExpressions.Regex("[^a-zA-Z0-9_]");
                    return regexItem.Replace(arrstring, string.Empty);
                }

                return "";
            }
            catch (Exception ex) { throw new Exception(string.Format("RemoveSpecialCharacters: {0}", ex.Message)); }
        }
        /// <summary>
        /// Status lookup for the 69-B spot check. Its body returns an empty string, and an
        /// exception would be returned as text rather than thrown.
        /// </summary>
        public string GetArticulo69B(string RFC)
        {
            try
            {

                return "";

            }
            catch (Exception ex)
            {
                return ex.ToString();
            }
        }


        /// <summary>
        /// Same contract for the article 69 spot check.
        /// </summary>
        public string GetAriculo69(string RFC)
        {
            try
            {

                return "";

            }
            catch (Exception ex)
            {
                return ex.ToString();
            }
        }

        /// <summary>
        /// Runs the UpdateOrInsertLN resource script and returns the ErrMessage column of its first
        /// result row. A script that returns no rows makes Rows[0] throw, and that is rethrown with
        /// this method's name.
        /// </summary>
        public string InsertOrUpdateLN()
        {
            try
            {
                return SqlHelper.ExecuteDatatable(Resources.UpdateOrInsertLN.ToString(), ConnectionString).Rows[0]["ErrMessage"].ToString();
            }
            catch (Exception ex) { throw new Exception("InsertOrUpdateLN: " + ex.Message); }
        }

        /// <summary>
        /// Bulk-copies every row of dt into TableName on ConnectionString. No column mappings are
        /// set, so columns are matched by position, which is why ProcessFiles builds dt from the
        /// table's own schema.
        /// </summary>
        public void BulkIns(DataTable dt, string TableName)
        {
            using (SqlBulkCopy SqlBC = new SqlBulkCopy(ConnectionString))
            {
                SqlBC.DestinationTableName = TableName;//Table Name
                SqlBC.WriteToServer(dt);
                SqlBC.Close();
            }
        }

        /// <summary>
        /// Truncates the named table. The name is inserted as given, and the returned count is
        /// discarded.
        /// </summary>
        public void TruncateTable(string TableName)
        {
            try
            {
                int Res = SqlHelper.ExecuteNonQuery($"truncate table {TableName}", ConnectionString);
            }
            catch (Exception ex) { throw new Exception(string.Format("TruncateTable: {0}", ex.Message)); }
        }

        /// <summary>
        /// Counts the named table's columns in INFORMATION_SCHEMA, leaving out the bookkeeping
        /// columns, so the result can be compared with a CSV header. Exigibles, Firmes,
        /// NoLocalizados and Sentencias also leave out Monto and FechaPub, and Eliminados leaves
        /// out FechaPub. Example: fileFirmes excludes eleven names. It runs on this instance's
        /// ConnectionString.
        /// </summary>
        public int TotalColumnasBD(string BookNameP)
        {
            string ColWhere = "";
            string conexion = ConnectionString;
            if (BookNameP == "fileExigibles" || BookNameP == "fileFirmes" || BookNameP == "fileNoLocalizados" || BookNameP == "fileSentencias")
            {
                ColWhere = ",'Monto','FechaPub'";
            }

            if (BookNameP == "fileEliminados") //Eliminados
            {
                ColWhere = ",'FechaPub'";
            }

            return Convert.ToInt32(SqlHelper.ExecuteScalar($"SELECT count(*) FROM Information_Schema.Columns WHERE TABLE_NAME = '{BookNameP}' and COLUMN_NAME not in ('CVE_ENC','FHA_ALTA','Usuario','FHA_CAMBIO','Descargado','FHA_CAMBIO_SAT','FHA_CAMBIO_DOC','Eliminado','FechaEliminacion' {ColWhere})", conexion));
        }

        /// <summary>
        /// Obtiene las facturas con RFC del proveedor boletinado
        /// </summary>
        /// <param name="tipo">Origen de los RFC a buscar</param>
        /// <returns>DataTable con los RFC boletinados</returns>
        public DataTable GetBoletinados(int tipo) // 0 Todos | 1 Proveedor | 2 Cliente
        {
            // Rebuilds the article 69 book from the LN69 list. It truncates the book, inserts the
            // active LN69 entries whose RFC belongs to an active client, supplier or both,
            // depending on tipo, then numbers the new rows and returns them. It returns null when
            // nothing is found or the book does not resolve. Every inserted row gets IsArticulo69
            // 1 and an empty EstatusInvestigacion.
            try
            {
                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);
                string HeaderTableNameSupplier = mtoArticulo69.GetHeaderTableName("eSupplier");

                var cons = new StringBuilder();
                // The TRUNCATE is only queued here; it runs with the rest of the batch inside the
                // check below.
                cons.AppendLine(string.Format("TRUNCATE TABLE {0}", HeaderTableName));

                string Where = string.Empty;
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    if (tipo == (int)DescargarArticulo.TipoFacturas.Clientes || tipo == (int)DescargarArticulo.TipoFacturas.Todos) //Clientes
                    {
                        Where = "WHERE ORIGEN='Clientes'";
                        cons.AppendFormat("INSERT INTO {0}(RFC,RAZONSOCIAL,TIPO,PERSONA,FECHAINICIAL,FECHAPUBLICACION,ISARTICULO69,ESTATUSINVESTIGACION,ORIGEN)", HeaderTableName);
                        cons.AppendLine("SELECT RFC, NOMBRE,TIPO, PERSONA,");
                        cons.AppendLine("CASE WHEN LEN(ISNULL(FECHAINI,''))<1 THEN NULL ELSE CONVERT(DATE,SUBSTRING(FECHAINI,0,11),103)END, ");
                        cons.AppendLine("CASE WHEN LEN(ISNULL(FECHAPUB,''))<1 THEN NULL ELSE CONVERT(DATE,SUBSTRING(FECHAPUB,0,11),103)END,");
                        cons.AppendLine("1,'', 'Clientes' ");
                        cons.AppendLine("FROM LN69 AS LN WHERE RFC IN (SELECT RFC FROM ECLIENT WHERE NUM_DOC > 0) and isnull(ELIMINADO, 0) = 0;");
                    }
                    if (tipo == (int)DescargarArticulo.TipoFacturas.Proveedor || tipo == (int)DescargarArticulo.TipoFacturas.Todos) //Proveedores
                    {
                        if (string.IsNullOrEmpty(Where))
                        {
                            Where = "WHERE ORIGEN='Proveedores'";
                        }
                        else
                        {
                            Where = "";
                        }

                        cons.AppendFormat("INSERT INTO {0}(RFC,RAZONSOCIAL,TIPO,PERSONA,FECHAINICIAL,FECHAPUBLICACION,ISARTICULO69,ESTATUSINVESTIGACION,ORIGEN)", HeaderTableName);
                        cons.AppendLine("SELECT RFC, NOMBRE,TIPO, PERSONA, ");
                        // SUBSTRING from position 0 with length 11 yields the first 10 characters,
                        // which style 103 reads as dd/mm/yyyy. Empty or null text becomes NULL.
                        cons.AppendLine("CASE WHEN LEN(ISNULL(FECHAINI,''))<1 THEN NULL ELSE CONVERT(DATE,SUBSTRING(FECHAINI,0,11),103)END, ");
                        cons.AppendLine("CASE WHEN LEN(ISNULL(FECHAPUB,''))<1 THEN NULL ELSE CONVERT(DATE,SUBSTRING(FECHAPUB,0,11),103)END,");
                        cons.AppendLine("1,'', 'Proveedores' ");
                        cons.AppendFormat("FROM LN69 AS LN WHERE RFC IN (SELECT RFC FROM {0} WHERE NUM_DOC > 0) and isnull(ELIMINADO, 0) = 0;", HeaderTableNameSupplier);
                    }

                    // Numbers the new rows, whose NUM_DOC is null, with consecutive values
                    // starting at the current FOL_ACT of the RFCARTICULO69 block. The UPDATE both
                    // assigns and advances @NUM_DOC on each row, and MAXDOP 1 keeps that update on
                    // one thread. Example: FOL_ACT 100 with three new rows gives 100, 101 and 102,
                    // and FOL_ACT becomes 103.
                    cons.AppendLine("DECLARE @NUM_DOC NUMERIC;");
                    cons.AppendLine("SET @NUM_DOC = ((SELECT TOP 1 FOL_ACT FROM DBCONF_BLOQ WHERE DES_BLOQ='RFCARTICULO69' AND ESTATUS='A' )-1);");
                    cons.AppendFormat("UPDATE {0} SET @NUM_DOC = NUM_DOC= @NUM_DOC + 1 WHERE NUM_DOC IS NULL  OPTION(MAXDOP 1);", HeaderTableName);
                    // The counter is written back to the block whose DES_BLOQ equals the resolved
                    // table name, while the start value was read from the RFCARTICULO69 block.
                    cons.AppendFormat("UPDATE DBCONF_BLOQ SET FOL_ACT=@NUM_DOC+1 WHERE DES_BLOQ='{0}';", HeaderTableName);

                    cons.AppendFormat("SELECT * FROM {0} {1}", HeaderTableName, Where);

                    DataTable dt = SqlHelper.ExecuteDatatable(cons.ToString(), ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                        return dt;
                    else
                        return null;
                }
                return null;
            }
            catch (Exception ex) { throw new Exception(string.Format("GetBoletinados: {0}", ex.Message)); }
        }

        /// <summary>
        /// Looks up the LN69 entries for the listed RFCs and left-joins the book table by RFC to
        /// use its NUM_DOC as ID, or 0 when the RFC is not in the book. The join has no NUM_DOC
        /// filter, so deleted book rows also match, and each matching book row yields one output
        /// row. Origen is always 'Clientes'. Returns null when nothing matches.
        /// </summary>
        public DataTable GetBoletinadosRFC(string RFCs)
        {
            try
            {
                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    DataTable dt = SqlHelper.ExecuteDatatable(
                    string.Format("select isnull({0}.NUM_DOC,0) as ID, ln.RFC,ln.Nombre as RazonSocial, ln.Tipo,'' as [Message], ln.Persona, ln.FechaIni as FechaInicial, ln.FechaPub as FechaPublicacion, 1 as IsArticulo69, '' as EstatusInvestigacion, 'Clientes' as Origen from ln69 as ln left join {0} on {0}.rfc = ln.rfc where ln.rfc in ({1})", HeaderTableName, ToSqlInList(RFCs)), ConnectionString);

                    if (dt != null && dt.Rows.Count > 0)
                        return dt;
                    else
                        return null;
                }
                return null;
            }
            catch (Exception ex) { throw new Exception(string.Format("GetBoletinadosRFC: {0}", ex.Message)); }
        }

        /// <summary>
        /// True only when the date part of the last list update is today. With no data,
        /// FechaActualizacion returns DateTime.MinValue, whose distance from today is never 0.
        /// </summary>
        public bool isVerifiedToday()
        {
            DateTime ModifiedDate = FechaActualizacion();
            var TotalDays = (DateTime.Today - ModifiedDate.Date).Days;

            if (TotalDays == 0)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Busca la ultima fecha en que se hizo la descarga correctamente
        /// </summary>
        /// <returns>datetime, fecha de descarga de lista de negros</returns>
        public DateTime FechaActualizacion()
        {
            try
            {
                // Returns an empty string when table ln69 does not exist, which the check below
                // turns into DateTime.MinValue. Otherwise it returns the FHA_CAMBIO of one row
                // that has a value.
                object result = SqlHelper.ExecuteScalar(
                    string.Format("IF (EXISTS (SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES  WHERE TABLE_NAME = 'ln69')) SELECT top 1 FHA_CAMBIO from ln69 where FHA_CAMBIO is not null ELSE SELECT ''"), ConnectionString);

                DateTime fhaCambio = default(DateTime);

                if (result != null && !string.IsNullOrEmpty(result.ToString()))
                {
                    fhaCambio = Convert.ToDateTime(result);
                }

                return fhaCambio;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("FechaActualizacion: {0}", ex.Message));
            }
        }


        /// <summary>
        /// Returns 1 once the soft delete has been sent, and 0 when neither the client book nor the
        /// supplier book resolves. The number of rows changed is not reported.
        /// </summary>
        public int DeleteRFC()
        {
            try
            {
                CLS_MAESTRA mtoArticulo69 = new CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = mtoArticulo69.GetHeaderTableName(BookName);
                string eClientHeaderName = mtoArticulo69.GetHeaderTableName("eClient");
                string eSupplierHeaderName = mtoArticulo69.GetHeaderTableName("eSupplier");

                if (!string.IsNullOrEmpty(eClientHeaderName) || !string.IsNullOrEmpty(eSupplierHeaderName))
                {
                    // Soft-deletes book rows whose RFC matches no active client and no active
                    // supplier. Both left joins must miss for a row to be hidden. A book that does
                    // not resolve is replaced by the other one, which both joins then test.
                    if (string.IsNullOrEmpty(eClientHeaderName)) eClientHeaderName = eSupplierHeaderName;
                    if (string.IsNullOrEmpty(eSupplierHeaderName)) eSupplierHeaderName = eClientHeaderName;
                    var datatable = SqlHelper.ExecuteDatatable(
                         $"UPDATE A SET A.NUM_DOC = A.NUM_DOC * -1 from {HeaderTableName} A left join {eClientHeaderName} c on A.rfc = c.rfc AND (C.NUM_DOC > 0) " +
                         $"LEFT JOIN {eSupplierHeaderName} P ON A.RFC = P.RFC AND (P.NUM_DOC > 0) where(c.rfc is null) AND(P.RFC IS NULL) AND(A.NUM_DOC > 0) ",
                         ConnectionString,
                         999);
                    return 1;
                }
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("DeleteRFC: {0}", ex.Message));
            }
        }
    }
}
