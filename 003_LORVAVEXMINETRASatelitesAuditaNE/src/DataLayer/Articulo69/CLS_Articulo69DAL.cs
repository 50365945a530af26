/*
 * Maintains the RFC list kept in the RFCArticulo69 book, finds invoices that involve listed RFCs,
 * and runs a job that downloads the published 69 and 69-B CSV lists, bulk-loads them and mails a
 * summary. Book queries find the physical table through CLS_MAESTRA.GetHeaderTableName and build
 * SQL text with the escaping helpers below. They treat only rows with NUM_DOC above zero as
 * active, because deleting negates NUM_DOC. In the download job, LoadBlacklistIndividual fetches
 * every file, archives them, and hands each one to ProcessFiles. ProcessFiles fills dt_lista69b,
 * Dt_Totales and Dt_Pruebas, which EnviarResultadosDescargas reads afterwards. The full 69-B file
 * has to be processed before the 69-B status files, since their counts come from dt_lista69b.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Text.RegularExpressions;
using System.Net;
using Ionic.Zip;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using System.Linq;
using System.Security.Cryptography;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69
{
    /// <summary>
    /// Most methods catch any failure and throw a new Exception that carries only the original
    /// message, sometimes with a method prefix. Callers therefore always receive System.Exception,
    /// whatever the source exception type was. HeaderTableName is an instance field that almost
    /// every method overwrites, so after a call it holds the table name that call resolved.
    /// </summary>
    public class CLS_Articulo69DAL
    {
        /// <summary>
        /// Constante para el nombre del libro en el que se guardan los articulos 69 individuales
        /// </summary>
        public const string BookName = "RFCArticulo69";
        /// <summary>
        /// Book name for the 69-B list. GetRelatedInvoicesCallBack resolves its table when
        /// CurrentArticle is anything other than 0.
        /// </summary>
        public const string BookName2 = "RFCArticulo69B";
        /// <summary>
        /// Constante para el nombre del libro en el que se guardan las facturas originales
        /// </summary>
        public const string BookNamegMaestra = "gMaestra";

        /// <summary>
        /// Holds the 69-B status file that ProcessFiles read most recently, and each status file
        /// replaces it. Its columns are read by the names F2 (RFC) and F4 (status) as returned by
        /// CLS_Excel.GetCSVFileData.
        /// </summary>
        private DataTable Dt_TMP;

        /// <summary>
        /// Download settings. LoadConfigLN assigns them at the start of LoadBlacklistIndividual.
        /// ExecDownload URLs, VerificarFechaActualizaionSAT and EnviarResultadosDescargas all read
        /// this field, so the load must come first.
        /// </summary>
        private CLS_ConfigListasNegrasInfo ConfigLN;

        private SplashScreenManager splash;

        /// <summary>
        /// propiedad con la cadena de conexion
        /// </summary>
        public string ConnectionString { get; set; }

        /// <summary>
        /// Variable para guardar el nombre de la tabla del libro de articulos 69
        /// </summary>
        private String HeaderTableName=String.Empty;

        /// <summary>
        /// Variable para guardar el nombre de la tabla del libro de factura originales
        /// </summary>
        private String HeaderTableNamegMaestra = String.Empty;

        /// <summary>
        /// Rows of the full 69-B file as ProcessFiles builds them for lista69b.csv. The Definitivo,
        /// Desvirtuado, Presunto and Sentencia Favorable files are counted against its Tipo column.
        /// Until lista69b.csv is processed it is an empty table with no Tipo column, and the
        /// Compute call in ProcessFiles would throw on it.
        /// </summary>
        DataTable dt_lista69b = new DataTable();

        /// <summary>
        /// Running sum of the rows loaded from every 69 file in ProcessFiles. The shown code only
        /// ever adds to it.
        /// </summary>
        Int32 Totales69 = 0;

        /// <summary>
        /// One row per processed list file, holding downloaded and expected counts and the column
        /// check. EstructuraResult69B gives it its columns, and EnviarResultadosDescargas splits
        /// its rows by Articulo '69' or '69B'.
        /// </summary>
        private DataTable Dt_Totales = new DataTable();

        /// <summary>
        /// Tabla Dt_Pruebas donde se guardaran todos los resultados de las verificaciones
        /// </summary>
        private DataTable Dt_Pruebas = new DataTable();

        /// <summary>
        /// Variable para guardar y verificar si Fecha de Actualización es la misma que la base de datos en la lista 69
        /// String FechaPublicacionSAT_69
        /// </summary>
        private String FechaPublicacionSAT_69 = String.Empty;

        /// <summary>
        /// Variable para guardar y verificar si Fecha de Actualización es la misma que la base de datos en la lista 69-B
        /// String FechaPublicacionSAT_69B
        /// </summary>
        private String FechaPublicacionSAT_69B = String.Empty;

        /// <summary>
        /// Variable para guardar BookName para saber Cual Libro es el que se utilizara por El documento
        /// </summary>
        private string BookNameLista69B = "";

        /// <summary>
        /// Variable para guardar y verificar si Fecha de Actualización es la misma que la base de datos en la lista 69-B biblioteca del SAT
        /// String String FechaPublicacionDOC_69B
        /// </summary>
        private string FechaPublicacionDOC_69B = String.Empty;

        /// <summary>
        /// Constructor de la clase
        /// </summary>
        public CLS_Articulo69DAL()
        {
            // If CONFIG.SystemConnectionString is null or empty, ConnectionString stays null until
            // a caller sets it. Every CLS_MAESTRA and SqlHelper call in this class then receives
            // that null value.
            if (!String.IsNullOrEmpty(CONFIG.SystemConnectionString)) this.ConnectionString = CONFIG.SystemConnectionString;
        }

        /// <summary>
        /// Escapa las comillas simples de un valor que se coloca dentro de una literal SQL
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        private static string EscapeSql(string value)
        {
            // Doubles each single quote so the value can sit inside a quoted SQL literal; for
            // example a'b becomes a''b. Null is treated as an empty string.
            return (value ?? String.Empty).Replace("'", "''");
        }

        /// <summary>
        /// Quita las comillas simples que delimitan un valor literal, si las tiene
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        private static string UnquoteSql(string value)
        {
            string s = (value ?? String.Empty).Trim();
            // A value is unwrapped only when it is at least two characters long and both starts
            // and ends with a quote. A lone ' is left as it is.
            if (s.Length >= 2 && s.StartsWith("'") && s.EndsWith("'"))
                s = s.Substring(1, s.Length - 2).Replace("''", "'");
            return s;
        }

        /// <summary>
        /// Arma una lista de literales SQL a partir de una lista de valores separados por coma
        /// </summary>
        /// <param name="lista"></param>
        /// <returns></returns>
        internal static string QuoteSqlList(string lista)
        {
            // Each comma-separated item is trimmed, unwrapped, escaped and wrapped again, so AAA,
            // 'BBB' gives 'AAA','BBB'. An empty or null list becomes a single empty literal '',
            // which keeps an IN (...) clause valid and matches no RFC.
            return String.Join(",", (lista ?? String.Empty).Split(',').Select(s => String.Format("'{0}'", EscapeSql(UnquoteSql(s)))));
        }

        /// <summary>
        /// Arma una lista de identificadores numéricos a partir de una lista separada por coma
        /// </summary>
        /// <param name="lista"></param>
        /// <returns></returns>
        internal static string ToIdList(string lista)
        {
            // Empty items are dropped and each remaining item is parsed as Int64, so 3, 5,,7 gives
            // 3,5,7. Any item that is not a number throws FormatException, and a number outside
            // the Int64 range throws OverflowException, before any SQL is built.
            return String.Join(",", (lista ?? String.Empty).Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(s => Convert.ToInt64(s.Trim()).ToString()));
        }

        /// <summary>
        /// Delimita el nombre de una columna
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        internal static string QuoteIdentifier(string name)
        {
            // Trims the name, removes any surrounding brackets and doubles inner closing brackets,
            // then wraps it in brackets. For example, [FechaInicial] stays [FechaInicial] and a]b
            // becomes [a]]b].
            return String.Format("[{0}]", (name ?? String.Empty).Trim().Trim('[', ']').Replace("]", "]]"));
        }

        /// <summary>
        /// Método para obtener la lista de proveeodres
        /// </summary>
        /// <returns></returns>
        public List<CLS_SupplierInfo> GetSuppliers()
        {
            try
            {
                // CLS_SupplierDAO is created without this instance's ConnectionString, so its
                // query uses whatever connection it sets up for itself.
                CLS_SupplierDAO obj = new CLS_SupplierDAO();

                return obj.GetEntityObjects();
            }
            catch (Exception ex) { throw new Exception(String.Format("CLS_Articulo69DAL.GetSuppliers: {0}", ex.Message)); }
        }
        /// <summary>
        /// Returns the invoices from gMaestraSAT and from the gMaestra book that involve any RFC in
        /// the RFC column of DtArticulo69. Supplier invoices match on the emitter RFC and client
        /// invoices on the receiver RFC. A null or empty table returns null without querying.
        /// </summary>
        public DataTable GetRelatedInvoices(DataTable DtArticulo69)
        {
            String FiltroSAT = String.Empty;
            String FiltroBD = String.Empty;
            String FiltroSAT_2 = String.Empty;
            String FiltroBD_2 = String.Empty;
            DataTable dtRelatedInvoices = null;
            try
            {
                if (DtArticulo69 != null && DtArticulo69.Rows.Count > 0)
                {
                    var SQLSATAuditaNET = new System.Text.StringBuilder();

                    FiltroSAT = "and RFCEmisorSAT in (";
                    FiltroBD = "and RFCEmisor in (";
                    // Builds one IN list per source from every row's RFC, each value escaped. The
                    // trailing comma is cut off afterwards, so rows A and B give "and RFCEmisorSAT
                    // in ('A','B')".
                    foreach (DataRow Row in DtArticulo69.Rows)
                    {
                        FiltroSAT += String.Format("'{0}',", EscapeSql(Row["RFC"].ToString()));
                        FiltroBD += String.Format("'{0}',", EscapeSql(Row["RFC"].ToString()));
                    }

                    FiltroSAT = FiltroSAT.Substring(0, FiltroSAT.Length - 1) + ")";
                    FiltroBD = FiltroBD.Substring(0, FiltroBD.Length - 1) + ")";

                    // The same lists are reused for client invoices by renaming the column, which
                    // changes RFCEmisorSAT to RFCReceptorSAT and RFCEmisor to RFCReceptor.
                    FiltroSAT_2 = FiltroSAT.Replace("RFCEmisorSAT", "RFCReceptorSAT");
                    FiltroBD_2 = FiltroBD.Replace("RFCEmisor", "RFCReceptor");

                    CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                    // The gMaestra book table name is resolved through this.ConnectionString and
                    // kept in HeaderTableNamegMaestra for the second branch of the UNION.
                    HeaderTableNamegMaestra = objMaestra.GetHeaderTableName(BookNamegMaestra);

                    // In a UNION the result takes its column names from this first SELECT. The
                    // second branch's RazonSocialReceptorSAT alias therefore comes back named
                    // RazonSocialEmisorSAT, and IsAuditaNet or IsGuardata tells the two sources
                    // apart.
                    SQLSATAuditaNET.AppendLine(String.Format("(SELECT cast((1) as bit) as IsAuditaNet, cast((0) as bit) as IsGuardata, NUM_DOC, SerieSAT, FolioSAT, FechaFacturacionSAT, FechaTimbradoSAT, RFCEmisorSAT as RFC, RazonSocialEmisorSAT,UUIDSAT,DescuentoSAT,","1"));
                    // TotalSAT comes out in MXN and carries a sign: 'ingreso' rows stay positive
                    // and all other types turn negative. The amount is multiplied by TipoCambioSAT
                    // only when the currency is not MXN and the rate is neither null nor 0. For
                    // example, a non-ingreso total of 100 USD at 17.5 gives -1750.
                    SQLSATAuditaNET.AppendLine("case when TipoComprobanteSAT='ingreso' then case when MonedaSAT='MXN' or isnull(TipoCambioSAT,0)=0 then TotalSAT else TotalSAT * TipoCambioSAT end  else case when MonedaSAT='MXN'or isnull(TipoCambioSAT,0)=0 then TotalSAT * -1 else TotalSAT * TipoCambioSAT * -1 end end as TotalSAT,");
                    SQLSATAuditaNET.AppendLine("MonedaSAT,VersionSAT,FormaDePagoSAT,MetodoDePagoSAT, cast((0) as bit) as Marcar,OrigenSAT AS Origen from gMaestraSAT ");
                    SQLSATAuditaNET.AppendLine(String.Format("where NUM_DOC > 0 and ((OrigenSAT = 'Proveedores' {0} or OrigenSAT = 'Clientes' {1} )))", FiltroSAT, FiltroSAT_2));
                    // UNION drops rows that are identical in every column. The source flags always
                    // differ between the branches, so one invoice present in both stores appears
                    // once per source.
                    SQLSATAuditaNET.AppendLine("union");
                    SQLSATAuditaNET.AppendLine(String.Format("(select cast((0) as bit) as IsAuditaNet, cast((1) as bit) as IsGuardata, NUM_DOC, Serie as SerieSAT, Folio as FolioSAT, FechaFacturacion as FechaFacturacionSAT, FechaTimbrado as FechaTimbradoSAT, RFCReceptor as RFC, RazonSocialReceptor as RazonSocialReceptorSAT,UUID as UUIDSAT, Descuento as DescuentoSAT,","2"));
                    SQLSATAuditaNET.AppendLine("case when TipoComprobante='ingreso' then case when Moneda='MXN' or isnull(TipoCambio,0)=0 then Total else Total * TipoCambio end  else case when Moneda='MXN'or isnull(TipoCambio,0)=0 then Total * -1 else Total * TipoCambio * -1 end end as TotalSAT,");
                    SQLSATAuditaNET.AppendLine(string.Format("Moneda as MonedaSAT,Version as VersionSAT,FormaDePago as FormaDePagoSAT,MetodoDePago as MetodoDePagoSAT, cast((0) as bit) as Marcar, Origen from {0} ", HeaderTableNamegMaestra));
                    SQLSATAuditaNET.AppendLine(String.Format("where NUM_DOC > 0 and ((Origen = 'Proveedores' {0} or Origen = 'Clientes' {1} )))", FiltroBD, FiltroBD_2));

                    // The full SQL text is logged with the user login before it runs, so a failing
                    // statement can be found in the log.
                    WriteToBitacora(SQLSATAuditaNET.ToString());
                    // The query runs on CONFIG.SystemConnectionString, while the table name came
                    // through this.ConnectionString. These are the same unless a caller changed
                    // ConnectionString after construction.
                    dtRelatedInvoices = SqlHelper.ExecuteDatatable(SQLSATAuditaNET.ToString(), CONFIG.SystemConnectionString);
                }

                return dtRelatedInvoices;
            }
            catch (Exception ex) { throw new Exception(String.Format("CLS_Articulo69DAL.GetRelatedInvoices: {0}", ex.Message)); }
        }


        /// <summary>
        /// Like GetRelatedInvoices, but it takes the RFCs from the whole table of the selected book.
        /// CurrentArticle 0 selects the 69 book and any other value selects 69-B. Invoices are
        /// merged by UUID, so a UUID found in both stores is taken from gMaestraSAT.
        /// </summary>
        public DataTable GetRelatedInvoicesCallBack(int CurrentArticle)
        {
            String FiltroSAT = String.Empty;
            String FiltroBD = String.Empty;
            String FiltroSAT_2 = String.Empty;
            String FiltroBD_2 = String.Empty;
            String BookNamePr = String.Empty;
            DataTable dtRelatedInvoices = null;
            try
            {
                var SQLSATCallBack = new System.Text.StringBuilder();

                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                HeaderTableNamegMaestra = objMaestra.GetHeaderTableName(BookNamegMaestra);
                // Chooses which list supplies the RFCs: RFCArticulo69 when CurrentArticle is 0,
                // otherwise RFCArticulo69B.
                BookNamePr = CurrentArticle == 0 ? objMaestra.GetHeaderTableName(BookName) : objMaestra.GetHeaderTableName(BookName2);

                SQLSATCallBack.AppendLine(@"");
                SQLSATCallBack.AppendLine(@"--Paso 1.Poner en tablas temporales a todos los rfcs encotrados en el artículo 69");
                // Supplier and client RFCs go into separate temp tables, because each must be
                // matched against a different RFC column of the invoices.
                SQLSATCallBack.AppendLine(@"select rfc into #rfcsproveedores from " + BookNamePr + " where num_doc>0 and Origen = 'Proveedores'");
                SQLSATCallBack.AppendLine(@"select rfc into #rfcsclientes from " + BookNamePr + " where num_doc>0 and Origen = 'Clientes'");

                SQLSATCallBack.AppendLine(@"--Paso 2.Poner en una tabla temporal los num_docs de las facturas de auditanet relacionadas a los rfcs encontrados");
                // Supplier invoices in gMaestraSAT are matched on RFCEmisorSAT and client invoices
                // on RFCReceptorSAT. Both sets land in #fact_auditanet together with the listed
                // RFC.
                SQLSATCallBack.AppendLine(@"select r.RFC, GMS.NUM_DOC into #fact_auditanet from #rfcsproveedores r inner join gMaestraSAT GMS on r.RFC = GMS.RFCEmisorSAT where GMS.NUM_DOC>0 and GMS.OrigenSAT='Proveedores'");
                SQLSATCallBack.AppendLine(@"insert into #fact_auditanet select r.RFC, GMS.NUM_DOC from #rfcsclientes r inner join gMaestraSAT GMS on r.RFC = GMS.RFCReceptorSAT where GMS.NUM_DOC>0 and GMS.OrigenSAT='Clientes'");

                SQLSATCallBack.AppendLine(@"--Paso 3.Poner en una tabla temporal los num_docs de las facturas de guardata relacionadas a los rfcs encontrados");
                SQLSATCallBack.AppendLine("select r.RFC, GM.NUM_DOC into #fact_guardata from #rfcsproveedores r inner join " + this.HeaderTableNamegMaestra + " GM on r.RFC = GM.RFCEmisor where GM.NUM_DOC>0 and GM.Origen='Proveedores'");
                SQLSATCallBack.AppendLine("insert into #fact_guardata select r.RFC, GM.NUM_DOC from #rfcsclientes r inner join " + this.HeaderTableNamegMaestra + " GM on r.RFC = GM.RFCReceptor where GM.NUM_DOC>0 and GM.Origen='Clientes'");

                SQLSATCallBack.AppendLine(@"--Paso 4.Guardar en una tabla temporal todos los datos de las facturas encontradas en auditanet");
                // Uses the same TotalSAT rule as GetRelatedInvoices: negative for anything but
                // 'ingreso', and converted with the exchange rate only when the currency is not
                // MXN and the rate is set.
                SQLSATCallBack.AppendLine(@"select cast((1) as bit) as IsAuditaNet, cast((0) as bit) as IsGuardata, GMS.NUM_DOC, SerieSAT, FolioSAT, FechaFacturacionSAT, FechaTimbradoSAT, RFCEmisorSAT as RFC, RazonSocialEmisorSAT,UUIDSAT,DescuentoSAT,");
                SQLSATCallBack.AppendLine(@"case when TipoComprobanteSAT = 'ingreso' then case when MonedaSAT = 'MXN' or isnull(TipoCambioSAT,0)= 0 then TotalSAT else TotalSAT* TipoCambioSAT end  else case when MonedaSAT = 'MXN'or isnull(TipoCambioSAT,0)= 0 then TotalSAT *-1 else TotalSAT* TipoCambioSAT *-1 end end as TotalSAT,");
                SQLSATCallBack.AppendLine(@"MonedaSAT,VersionSAT,FormaDePagoSAT,MetodoDePagoSAT, cast((0) as bit) as Marcar,OrigenSAT AS Origen");
                // SELECT INTO creates #auditanet with exactly these columns in this order. Step 6
                // later inserts #guardata rows into it by position.
                SQLSATCallBack.AppendLine(@"into #auditanet");
                SQLSATCallBack.AppendLine(@"from #fact_auditanet fa inner join gMaestraSAT GMS on fa.NUM_DOC = GMS.NUM_DOC");

                SQLSATCallBack.AppendLine(@"--Paso 5.Guardar en una tabla temporal todos los datos de las facturas encontradas en guardata");
                // This column list must keep the same count and order as step 4, because step 6
                // copies g.* into #auditanet by position and not by name.
                SQLSATCallBack.AppendLine(@"select cast((0) as bit) as IsAuditaNet, cast((1) as bit) as IsGuardata, GM.NUM_DOC, Serie as SerieSAT, Folio as FolioSAT, FechaFacturacion as FechaFacturacionSAT, FechaTimbrado as FechaTimbradoSAT, RFCReceptor as RFC, RazonSocialReceptor as RazonSocialReceptorSAT,UUID as UUIDSAT, Descuento as DescuentoSAT,");
                SQLSATCallBack.AppendLine(@"case when TipoComprobante = 'ingreso' then case when Moneda = 'MXN' or isnull(TipoCambio,0)= 0 then Total else Total* TipoCambio end  else case when Moneda = 'MXN'or isnull(TipoCambio,0)= 0 then Total *-1 else Total* TipoCambio *-1 end end as TotalSAT,");
                SQLSATCallBack.AppendLine(@"Moneda, Version, FormaDePago, MetodoDePago, cast((0) as bit) as Marcar, GM.Origen AS Origen");
                SQLSATCallBack.AppendLine(@"into #guardata");
                SQLSATCallBack.AppendLine(@"from #fact_guardata fg inner join " + this.HeaderTableNamegMaestra + " GM on fg.num_doc = GM.num_doc");

                SQLSATCallBack.AppendLine("--Paso 6.Agregar a la tabla temporal de auditanet, los datos de las facturas que se encuentran solo en guardata");
                // Anti-join on UUID: a gMaestra invoice is added only when no gMaestraSAT row
                // already has its UUID, so gMaestraSAT wins for invoices found in both.
                SQLSATCallBack.AppendLine(@"insert into #auditanet select g.* from #guardata g left outer join #auditanet a  on g.UUIDSAT = a.UUIDSAT where a.UUIDSAT is null");

                SQLSATCallBack.AppendLine("--Paso 7.Obtener todos los datos de la tabla temporal #auditanet");
                SQLSATCallBack.AppendLine(@"select *from #auditanet	--2057835");

                SQLSATCallBack.AppendLine(@"--Paso 8.Eliminar las tablas temporales");
                // The temp tables are dropped at the end of the batch. A later run on the same
                // pooled session would otherwise fail, because SELECT INTO cannot create a table
                // that already exists.
                SQLSATCallBack.AppendLine(@"drop table #rfcsproveedores");
                SQLSATCallBack.AppendLine(@"drop table #rfcsclientes");
                SQLSATCallBack.AppendLine(@"drop table #fact_auditanet");
                SQLSATCallBack.AppendLine(@"drop table #fact_guardata");
                SQLSATCallBack.AppendLine(@"drop table #auditanet");
                SQLSATCallBack.AppendLine(@"drop table #guardata");

                WriteToBitacora(SQLSATCallBack.ToString());
                // The whole script goes as one batch, so every temp table lives in one session.
                // The third SqlHelper argument is passed only here and in the list queries.
                dtRelatedInvoices = SqlHelper.ExecuteDatatable(SQLSATCallBack.ToString(), CONFIG.SystemConnectionString, 999);
                return dtRelatedInvoices;
            }
            catch (Exception ex) { throw new Exception(String.Format("CLS_Articulo69DAL.GetRelatedInvoices: {0}", ex.Message)); }
        }

        /// <summary>
        /// Same union as GetRelatedInvoices but for one RFC. It runs through its own SqlConnection
        /// and SqlDataAdapter instead of SqlHelper, and it always returns a table, empty when
        /// nothing matches.
        /// </summary>
        public DataTable GetRelatedInvoicesByRFC(string RFC)
        {
            String FiltroSAT = String.Empty;
            String FiltroBD = String.Empty;
            String FiltroSAT_2 = String.Empty;
            String FiltroBD_2 = String.Empty;
            DataTable dtRelatedInvoices = null;
            try
            {
                var SQLSATAuditaNET = new System.Text.StringBuilder();

                // A single escaped equality replaces the IN list. The renaming on the next lines
                // turns it into the receiver filter for client invoices.
                FiltroSAT = String.Format("and RFCEmisorSAT = '{0}'", EscapeSql(RFC));
                FiltroBD = String.Format("and RFCEmisor = '{0}'", EscapeSql(RFC));

                FiltroSAT_2 = FiltroSAT.Replace("RFCEmisorSAT", "RFCReceptorSAT");
                FiltroBD_2 = FiltroBD.Replace("RFCEmisor", "RFCReceptor");

                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                this.HeaderTableNamegMaestra = objMaestra.GetHeaderTableName(BookNamegMaestra);

                SQLSATAuditaNET.AppendLine(String.Format("(SELECT cast((1) as bit) as IsAuditaNet, cast((0) as bit) as IsGuardata, NUM_DOC, SerieSAT, FolioSAT, FechaFacturacionSAT, FechaTimbradoSAT, RFCEmisorSAT as RFC, RazonSocialEmisorSAT,UUIDSAT,DescuentoSAT,", "1"));
                SQLSATAuditaNET.AppendLine("case when TipoComprobanteSAT='ingreso' then case when MonedaSAT='MXN' or isnull(TipoCambioSAT,0)=0 then TotalSAT else TotalSAT * TipoCambioSAT end  else case when MonedaSAT='MXN'or isnull(TipoCambioSAT,0)=0 then TotalSAT * -1 else TotalSAT * TipoCambioSAT * -1 end end as TotalSAT,");
                SQLSATAuditaNET.AppendLine("MonedaSAT,VersionSAT,FormaDePagoSAT,MetodoDePagoSAT, cast((0) as bit) as Marcar,OrigenSAT AS Origen from gMaestraSAT ");
                SQLSATAuditaNET.AppendLine(String.Format("where NUM_DOC > 0 and ((OrigenSAT = 'Proveedores' {0} or OrigenSAT = 'Clientes' {1} )))", FiltroSAT, FiltroSAT_2));
                SQLSATAuditaNET.AppendLine("union");
                SQLSATAuditaNET.AppendLine(String.Format("(select cast((0) as bit) as IsAuditaNet, cast((1) as bit) as IsGuardata, NUM_DOC, Serie as SerieSAT, Folio as FolioSAT, FechaFacturacion as FechaFacturacionSAT, FechaTimbrado as FechaTimbradoSAT, RFCReceptor as RFC, RazonSocialReceptor as RazonSocialReceptorSAT,UUID as UUIDSAT, Descuento as DescuentoSAT,", "2"));
                SQLSATAuditaNET.AppendLine("case when TipoComprobante='ingreso' then case when Moneda='MXN' or isnull(TipoCambio,0)=0 then Total else Total * TipoCambio end  else case when Moneda='MXN'or isnull(TipoCambio,0)=0 then Total * -1 else Total * TipoCambio * -1 end end as TotalSAT,");
                SQLSATAuditaNET.AppendLine(string.Format("Moneda as MonedaSAT,Version as VersionSAT,FormaDePago as FormaDePagoSAT,MetodoDePago as MetodoDePagoSAT, cast((0) as bit) as Marcar, Origen from {0} ", HeaderTableNamegMaestra));
                SQLSATAuditaNET.AppendLine(String.Format("where NUM_DOC > 0 and ((Origen = 'Proveedores' {0} or Origen = 'Clientes' {1} )))", FiltroBD, FiltroBD_2));

                WriteToBitacora(SQLSATAuditaNET.ToString());
                // The using blocks dispose the connection, command and adapter even if Fill
                // throws. The explicit Open and Close only frame the Fill call.
                using (var sqlConn = new System.Data.SqlClient.SqlConnection(CONFIG.SystemConnectionString))
                {
                    using (var sqlCmd = new System.Data.SqlClient.SqlCommand(SQLSATAuditaNET.ToString(), sqlConn))
                    {
                        using (var sqlAdapter = new System.Data.SqlClient.SqlDataAdapter(sqlCmd))
                        {
                            dtRelatedInvoices = new DataTable();
                            sqlConn.Open();
                            sqlAdapter.Fill(dtRelatedInvoices);
                            sqlConn.Close();
                        }
                    }
                }

                return dtRelatedInvoices;
            }
            catch (Exception ex) { throw new Exception(String.Format("CLS_Articulo69DAL.GetRelatedInvoices: {0}", ex.Message)); }
        }

        /// <summary>
        /// Prefixes the message with gUsuario.Login and appends it to the event log file. Every
        /// error is swallowed, so a logging failure never stops the query that called it.
        /// </summary>
        void WriteToBitacora(string _msj)
        {
            try
            {
                _msj = String.Format("{0} {1}", gUsuario.Login, _msj);
                CLS_EventLog.AppendToLogFile(_msj);
            }
            catch { }
        }
        /// <summary>
        /// Metodo para obtener la lista de articulo 69
        /// </summary>
        /// <param name="row"></param>
        /// <returns></returns>
        public CLS_Articulo69Info GetEntityObject(DataRow row)
        {
            CLS_Articulo69Info Articulo69Info = new CLS_Articulo69Info();

            try
            {
                // Each column is read only when it is not DBNull, so a null leaves the property at
                // its default. Every column named here must exist in the row, or the indexer
                // throws.
                if (row["NUM_DOC"] != DBNull.Value) Articulo69Info.Id = Convert.ToInt32(row["NUM_DOC"]);
                if (row["RFC"] != DBNull.Value) Articulo69Info.RFC = row["RFC"].ToString();
                if (row["RazonSocial"] != DBNull.Value) Articulo69Info.RazonSocial = row["RazonSocial"].ToString();
                // A direct cast, so IsArticulo69 must hold a real Boolean. A bit column does; a
                // stored 0 or 1 as an integer would throw InvalidCastException.
                if (row["IsArticulo69"] != DBNull.Value) Articulo69Info.IsArticulo69 = (Boolean)row["IsArticulo69"];
                if (row["Tipo"] != DBNull.Value) Articulo69Info.Tipo = row["Tipo"].ToString();
                if (row["EstatusInvestigacion"] != DBNull.Value) Articulo69Info.EstatusInvestigacion = row["EstatusInvestigacion"].ToString();
                if (row["Message"] != DBNull.Value) Articulo69Info.Message = row["Message"].ToString();
                if (row["Persona"] != DBNull.Value) Articulo69Info.Persona = row["Persona"].ToString();
                // A date that is non-null but prints as empty text is mapped to DateTime.MinValue.
                // Any other text goes through Convert.ToDateTime under the current culture.
                if (row["FechaInicial"] != DBNull.Value)
                    if (!String.IsNullOrEmpty(row["FechaInicial"].ToString()))
                    {
                        Articulo69Info.FechaInicial = Convert.ToDateTime(row["FechaInicial"]);
                    }
                    else
                    {
                        Articulo69Info.FechaInicial = DateTime.MinValue;
                    }
                if (row["FechaPublicacion"] != DBNull.Value)
                    if (!String.IsNullOrEmpty(row["FechaPublicacion"].ToString()))
                    {
                        Articulo69Info.FechaPublicacion = Convert.ToDateTime(row["FechaPublicacion"]);
                    }
                    else
                    {
                        Articulo69Info.FechaPublicacion = DateTime.MinValue;
                    }

                if (row["Origen"] != DBNull.Value) Articulo69Info.Origen = row["Origen"].ToString();

                return Articulo69Info;
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Entity Object del artículo 69 de la lista del RFC
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        public CLS_Articulo69Info GetEntityObject(Int32 id)
        {
            try
            {
                CLS_Articulo69Info Articulo69Info = new CLS_Articulo69Info();

                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };

                // Only the RFCArticulo69 book is searched. With no table registered for that book,
                // the method returns null before querying.
                String TableName = objMaestra.GetHeaderTableName(BookName);

                if (!String.IsNullOrEmpty(TableName))
                {
                    // id is an Int32, so formatting it into the SQL needs no escaping. The num_doc
                    // > 0 condition hides soft-deleted rows, whose NUM_DOC was negated.
                    String sql = String.Format("select * from {0} where (num_doc >0) and (num_doc ={1})",
                        TableName, id);

                    var dt = SqlHelper.ExecuteDatatable(sql, this.ConnectionString);

                    if (dt != null && dt.Rows.Count > 0)
                    {
                        // Only the first row is mapped, through GetEntityObject(DataRow); no match
                        // gives null rather than an empty object.
                        return GetEntityObject(dt.Rows[0]);
                    }
                    else
                    {
                        return null;
                    }
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Metodo para insertar en la lista del articulo 69
        /// </summary>
        /// <param name="Articulo69Info"></param>
        /// <returns></returns>
        public Int32 Insert(CLS_Articulo69Info Articulo69Info)
        {
            try
            {
                if (Articulo69Info != null)
                {
                    List<CLS_FieldValues> Fields = new List<CLS_FieldValues>();

                    // Fields are written by column name into the book through
                    // Functions.InsertinBook. RazonSocial.ToString() throws when RazonSocial is
                    // null.
                    Fields.Add(new CLS_FieldValues("RFC", Articulo69Info.RFC, FieldType.String));
                    Fields.Add(new CLS_FieldValues("RazonSocial", Articulo69Info.RazonSocial.ToString(), FieldType.String));
                    // The flag is sent as the text 1 or 0 with FieldType.Stt instead of as a
                    // Boolean.
                    Fields.Add(new CLS_FieldValues("IsArticulo69", Convert.ToBoolean(Articulo69Info.IsArticulo69) ? 1.ToString() : 0.ToString(), FieldType.Stt));
                    Fields.Add(new CLS_FieldValues("Tipo", Articulo69Info.Tipo, FieldType.String));
                    Fields.Add(new CLS_FieldValues("EstatusInvestigacion", Articulo69Info.EstatusInvestigacion, FieldType.String));
                    Fields.Add(new CLS_FieldValues("Message", Articulo69Info.Message, FieldType.String));
                    Fields.Add(new CLS_FieldValues("Persona", Articulo69Info.Persona, FieldType.String));
                    // DateTime.ToString() uses the current culture's format, so the receiving book
                    // code has to parse dates in that same culture.
                    Fields.Add(new CLS_FieldValues("FechaInicial", Articulo69Info.FechaInicial.ToString(), FieldType.Date));
                    Fields.Add(new CLS_FieldValues("FechaPublicacion", Articulo69Info.FechaPublicacion.ToString(), FieldType.Date));
                    Fields.Add(new CLS_FieldValues("Origen", Articulo69Info.Origen, FieldType.String));

                    CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };

                    // The table name only confirms that the book exists. The insert itself goes
                    // through InsertinBook by book name.
                    HeaderTableName = objMaestra.GetHeaderTableName(BookName);

                    if (!String.IsNullOrEmpty(HeaderTableName))
                        return Functions.InsertinBook(BookName, Fields, null, this.ConnectionString);
                }
            }
            catch (Exception ex) { throw new Exception(ex.Message); }

            // Returns 0 when the info is null, when no table is registered, or when the insert is
            // skipped for those reasons; otherwise it returns InsertinBook's result.
            return 0;
        }

        /// <summary>
        /// Método para insertar en la lista del artículo 69
        /// </summary>
        /// <param name="nRow"></param>
        /// <returns></returns>
        public Int32 Insert(DataRow nRow)
        {
            try
            {
                if (nRow != null)
                {
                    List<CLS_FieldValues> Fields = new List<CLS_FieldValues>();

                    // The row must have every column named here. DBNull values turn into empty
                    // strings through ToString.
                    Fields.Add(new CLS_FieldValues("RFC", nRow["RFC"].ToString(), FieldType.String));
                    Fields.Add(new CLS_FieldValues("RazonSocial", nRow["RazonSocial"].ToString(), FieldType.String));
                    // Convert.ToBoolean throws InvalidCastException on DBNull, so IsArticulo69
                    // must hold a value.
                    Fields.Add(new CLS_FieldValues("IsArticulo69", Convert.ToBoolean(nRow["IsArticulo69"]) ? 1.ToString() : 0.ToString(), FieldType.Stt));
                    Fields.Add(new CLS_FieldValues("Tipo", nRow["Tipo"].ToString(), FieldType.String));
                    Fields.Add(new CLS_FieldValues("EstatusInvestigacion", nRow["EstatusInvestigacion"].ToString().ToString(), FieldType.String));
                    Fields.Add(new CLS_FieldValues("Message", nRow["Message"].ToString().ToString(), FieldType.String));
                    Fields.Add(new CLS_FieldValues("Persona", nRow["Persona"].ToString().ToString(), FieldType.String));
                    Fields.Add(new CLS_FieldValues("FechaInicial", nRow["FechaInicial"].ToString().ToString(), FieldType.Date));
                    Fields.Add(new CLS_FieldValues("FechaPublicacion", nRow["FechaPublicacion"].ToString().ToString(), FieldType.Date));
                    Fields.Add(new CLS_FieldValues("Origen", nRow["Origen"].ToString().ToString(), FieldType.String));

                    CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };

                    HeaderTableName = objMaestra.GetHeaderTableName(BookName);

                    if (!String.IsNullOrEmpty(HeaderTableName))
                        return Functions.InsertinBook(BookName, Fields, null, this.ConnectionString);
                }
            }
            catch (Exception ex) { throw new Exception(ex.Message); }

            return 0;
        }

        /// <summary>
        /// Método para modificar un artículo 69
        /// </summary>
        /// <param name="Articulo69Info"></param>
        /// <returns></returns>
        public Int32 Update(CLS_Articulo69Info Articulo69Info)
        {
            try
            {
                if (Articulo69Info != null)
                {
                    List<CLS_FieldValues> Fields = new List<CLS_FieldValues>();

                    Fields.Add(new CLS_FieldValues("RFC", Articulo69Info.RFC, FieldType.String));
                    Fields.Add(new CLS_FieldValues("RazonSocial", Articulo69Info.RazonSocial.ToString(), FieldType.String));
                    Fields.Add(new CLS_FieldValues("IsArticulo69", Convert.ToBoolean(Articulo69Info.IsArticulo69) ? 1.ToString() : 0.ToString(), FieldType.Stt));
                    Fields.Add(new CLS_FieldValues("Tipo", Articulo69Info.Tipo, FieldType.String));
                    Fields.Add(new CLS_FieldValues("EstatusInvestigacion", Articulo69Info.EstatusInvestigacion, FieldType.String));
                    Fields.Add(new CLS_FieldValues("Message", Articulo69Info.Message, FieldType.String));
                    Fields.Add(new CLS_FieldValues("Persona", Articulo69Info.Persona, FieldType.String));
                    Fields.Add(new CLS_FieldValues("FechaInicial", Articulo69Info.FechaInicial.ToString(), FieldType.Date));
                    Fields.Add(new CLS_FieldValues("FechaPublicacion", Articulo69Info.FechaPublicacion.ToString(), FieldType.Date));
                    Fields.Add(new CLS_FieldValues("Origen", Articulo69Info.Origen, FieldType.String));

                    CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };

                    HeaderTableName = objMaestra.GetHeaderTableName(BookName);

                    if (!String.IsNullOrEmpty(HeaderTableName))
                    {
                        // The row to change is picked by Articulo69Info.Id, which GetEntityObject
                        // fills from NUM_DOC.
                        return Functions.UpdateinBook(BookName, Fields, null, Articulo69Info.Id, this.ConnectionString);
                    }
                }

                // Int32.MinValue signals that nothing was attempted: either a null argument or no
                // book table.
                return Int32.MinValue;
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Método para modificar el artículo 69
        /// </summary>
        /// <param name="nRow"></param>
        /// <returns></returns>
        public Int32 Update(DataRow nRow)
        {
            try
            {
                if (nRow != null)
                {
                    List<CLS_FieldValues> Fields = new List<CLS_FieldValues>();

                    Fields.Add(new CLS_FieldValues("RFC", nRow["RFC"].ToString(), FieldType.String));
                    Fields.Add(new CLS_FieldValues("RazonSocial", nRow["RazonSocial"].ToString(), FieldType.String));
                    Fields.Add(new CLS_FieldValues("IsArticulo69", Convert.ToBoolean(nRow["IsArticulo69"]) ? 1.ToString() : 0.ToString(), FieldType.Stt));
                    Fields.Add(new CLS_FieldValues("Tipo", nRow["Tipo"].ToString(), FieldType.String));
                    Fields.Add(new CLS_FieldValues("EstatusInvestigacion", nRow["EstatusInvestigacion"].ToString().ToString(), FieldType.String));
                    Fields.Add(new CLS_FieldValues("Message", nRow["Message"].ToString().ToString(), FieldType.String));
                    Fields.Add(new CLS_FieldValues("Persona", nRow["Persona"].ToString().ToString(), FieldType.String));
                    Fields.Add(new CLS_FieldValues("FechaInicial", nRow["FechaInicial"].ToString().ToString(), FieldType.Date));
                    Fields.Add(new CLS_FieldValues("FechaPublicacion", nRow["FechaPublicacion"].ToString().ToString(), FieldType.Date));
                    Fields.Add(new CLS_FieldValues("Origen", nRow["Origen"].ToString().ToString(), FieldType.String));

                    CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };

                    HeaderTableName = objMaestra.GetHeaderTableName(BookName);

                    if (!String.IsNullOrEmpty(HeaderTableName))
                    {
                        // This overload takes the NUM_DOC from a column named ID, as GetListaRFC
                        // returns it, not from NUM_DOC.
                        return Functions.UpdateinBook(BookName, Fields, null, Convert.ToInt32(nRow["ID"]), this.ConnectionString);
                    }
                }

                return Int32.MinValue;
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Método para borrar en la lista del articulo 69
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        public Int32 Delete(Int32 id)
        {
            try
            {
                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };

                HeaderTableName = objMaestra.GetHeaderTableName(BookName);

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    // A soft delete: NUM_DOC is negated, so 57 becomes -57 and every query here
                    // that filters NUM_DOC > 0 stops seeing the row. The statement selects
                    // nothing, so the return value is whatever SqlHelper.ExecuteScalar gives for
                    // no result set, passed through Convert.ToInt32, which turns null into 0.
                    String sql = String.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1};", HeaderTableName, id);

                    return Convert.ToInt32(SqlHelper.ExecuteScalar(sql, this.ConnectionString));
                }
                else
                {
                    return Int32.MinValue;
                }
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Métodos para obtene la lista de RFCS para detectar los articulos 69
        /// </summary>
        /// <returns></returns>
        public DataTable GetListaRFC()
        {
            DataTable dtListanegra = new DataTable();
            System.Text.StringBuilder objSQL = new System.Text.StringBuilder();
            try
            {
                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                // Attachment flags come from the Digitalizador_Articulo69 book. Only its rows with
                // TipoArticulo = 0 count toward the 69 list.
                HeaderTableName = objMaestra.GetHeaderTableName(BookName);
                string HeaderTableNameDigitalizador = objMaestra.GetHeaderTableName("Digitalizador_Articulo69");

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    // #DocDi marks each RFC that has a scanned document. An RFC with no entry gets
                    // a NULL Adjuntos value from the left join further down.
                    objSQL.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    objSQL.AppendLine(String.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =0", HeaderTableNameDigitalizador));
                    // Dates are staged as nvarchar and cast to date only in the final SELECT.
                    // Marcar is always 0 and is there for the caller to toggle.
                    objSQL.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),[Message] nvarchar(max),Persona nvarchar(1000),FechaInicial nvarchar(100),FechaPublicacion nvarchar(100),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");
                    objSQL.AppendLine("declare @ID int");
                    objSQL.AppendLine("declare @RFC nvarchar(30)");
                    objSQL.AppendLine("set @ID =0");
                    objSQL.AppendLine("set @RFC =''");
                    // The cursor visits each distinct active RFC once. For each one, the newest
                    // row by FHA_ALTA is copied into #Articulo69, so the result has exactly one
                    // row per RFC.
                    objSQL.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    objSQL.AppendLine(String.Format("SELECT distinct rfc from {0} where num_doc>0 ", HeaderTableName));
                    objSQL.AppendLine("OPEN #ListaNegra  ");
                    objSQL.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    objSQL.AppendLine("INTO @RFC");
                    objSQL.AppendLine("WHILE @@FETCH_STATUS = 0  ");
                    objSQL.AppendLine("BEGIN  ");
                    objSQL.AppendLine("insert into #Articulo69 ");
                    objSQL.AppendLine("select top 1 A69.num_doc,A69.rfc,A69.RazonSocial,A69.Tipo,A69.IsArticulo69,");
                    objSQL.AppendLine("A69.EstatusInvestigacion,A69.[Message],A69.Persona,A69.FechaInicial,A69.FechaPublicacion,A69.Origen,0,Dc.Adjunto ");
                    objSQL.AppendLine(String.Format("from {0} A69", HeaderTableName));
                    // The collation is forced on the join so that #DocDi, which uses the tempdb
                    // default collation, can be compared with the book column without a collation
                    // conflict, and the comparison ignores case.
                    objSQL.AppendLine(String.Format("left outer join  #DocDi Dc on A69.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC "));
                    objSQL.AppendLine(String.Format("where num_doc >0 and A69.RFC =@RFC order by A69.FHA_ALTA desc"));
                    objSQL.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    objSQL.AppendLine("END");
                    objSQL.AppendLine("CLOSE #ListaNegra");
                    objSQL.AppendLine("DEALLOCATE #ListaNegra ");
                    // The casts turn the staged text dates into date values. Output is ordered by
                    // ID and then Origen.
                    objSQL.AppendLine("select ID,RFC,RazonSocial,Tipo,IsArticulo69,EstatusInvestigacion,[Message],Persona,cast ((FechaInicial) as date )as FechaInicial,cast((FechaPublicacion)as date) as FechaPublicacion,Origen,Marcar,Adjuntos  from #Articulo69 ");
                    objSQL.AppendLine("order by ID,Origen");
                    // Dropping both temp tables at the end lets the same session run the batch
                    // again.
                    objSQL.AppendLine("drop table #Articulo69");
                    objSQL.AppendLine("drop table #DocDi");
                    dtListanegra = SqlHelper.ExecuteDatatable(objSQL.ToString(), this.ConnectionString, 999);

                    return dtListanegra;
                }
                return dtListanegra;
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }

        public DataTable GetListaRFC2()
        {
            DataTable dtListanegra = new DataTable();
            System.Text.StringBuilder objSQL = new System.Text.StringBuilder();
            try
            {
                CLS_MAESTRA objMaestra = new CLS_MAESTRA()
                { ConnectionString = this.ConnectionString };
                HeaderTableName = objMaestra.GetHeaderTableName(BookName);
                string HeaderTableNameDigitalizador = objMaestra.GetHeaderTableName("Digitalizador_Articulo69");

                if (!String.IsNullOrEmpty(this.HeaderTableName))
                {
                    objSQL.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    objSQL.AppendLine(String.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =0", HeaderTableNameDigitalizador));
                    objSQL.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),[Message] nvarchar(max),Persona nvarchar(1000),FechaInicial nvarchar(100),FechaPublicacion nvarchar(100),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");
                    // Unlike GetListaRFC, every active row is staged here, not just the newest per
                    // RFC.
                    objSQL.AppendLine("insert into #Articulo69 ");
                    objSQL.AppendLine("select A69.num_doc,A69.rfc,A69.RazonSocial,A69.Tipo,A69.IsArticulo69,");
                    objSQL.AppendLine("A69.EstatusInvestigacion,A69.[Message],A69.Persona,A69.FechaInicial,A69.FechaPublicacion,A69.Origen,0,Dc.Adjunto");
                    objSQL.AppendLine(String.Format("from {0} A69", HeaderTableName));
                    objSQL.AppendLine("left outer join  #DocDi Dc on A69.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC ");
                    objSQL.AppendLine("where num_doc > 0");
                    objSQL.AppendLine("order by A69.FHA_ALTA desc");
                    // #rfcdup counts RFC and Origen pairs that appear more than once. It is only
                    // joined with a left join below, so it does not limit which RFCs are kept.
                    objSQL.AppendLine("select rfc, origen, count(rfc) as total into #rfcdup  from #Articulo69");
                    objSQL.AppendLine("group by rfc, origen");
                    objSQL.AppendLine("having count(rfc) > 1");
                    // For every RFC this finds the latest FechaInicial as a date; the left join
                    // and grouping by A69.rfc leave every RFC in the set.
                    objSQL.AppendLine("select A69.rfc, max(cast((A69.FechaInicial) as date)) as fecha into #RFCUNIQ from #Articulo69 A69");
                    objSQL.AppendLine("left outer join  #rfcdup rd on A69.RFC collate SQL_Latin1_General_CP1_CI_AS =rd.RFC");
                    objSQL.AppendLine("group by  A69.rfc");
                    objSQL.AppendLine("order by A69.rfc");
                    objSQL.AppendLine("select  A69.ID, A69.RFC, A69.RazonSocial, A69.Tipo, A69.IsArticulo69, A69.EstatusInvestigacion, A69.Message, A69.Persona, cast((A69.FechaInicial) as date) as FechaInicial,");
                    objSQL.AppendLine("cast((A69.FechaPublicacion) as date) as FechaPublicacion, A69.Origen, A69.Marcar, A69.Adjuntos");
                    objSQL.AppendLine("from #Articulo69  A69");
                    objSQL.AppendLine("left outer join  #RFCUNIQ RU on A69.RFC collate SQL_Latin1_General_CP1_CI_AS =RU.RFC ");
                    // Keeps only the rows whose FechaInicial equals that RFC's latest date. For
                    // example, an RFC with rows on two different dates keeps only the later one,
                    // and if several rows share the latest date they are all kept. Rows with a
                    // null FechaInicial never compare equal and are dropped.
                    objSQL.AppendLine("WHERE cast ((A69.FechaInicial) as date) = RU.FECHA");
                    objSQL.AppendLine("order by rfc, tipo, fechainicial--ID, Origen");
                    objSQL.AppendLine("drop table #Articulo69");
                    objSQL.AppendLine("drop table #DocDi");
                    objSQL.AppendLine("drop table #rfcdup");
                    objSQL.AppendLine("DROP TABLE #RFCUNIQ");

                    dtListanegra = SqlHelper.ExecuteDatatable(objSQL.ToString(), this.ConnectionString, 999);

                    return dtListanegra;
                }
                return dtListanegra;
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }
        public DataTable GetListaRFC(string FHAINI, string FHAFIN, string Campo, string Origen)
        {
            DataTable dtListanegra = new DataTable();
            System.Text.StringBuilder objSQL = new System.Text.StringBuilder();
            string Campos = string.Empty;
            string Origenes = string.Empty;

            try
            {
                if (Campo == "Todos")
                {
                    Campos = @" ";

                    if (Origen == "Todos")
                    {
                        Origenes = @" ";
                    }
                    else
                    {
                        Origenes = string.Format(@" and origen ='{0}' ", EscapeSql(Origen));
                    }
                }
                else
                {
                    // Filters on the column named by Campo, bracketed by QuoteIdentifier. The
                    // dateadd/datediff pair truncates both the column and the bounds to midnight,
                    // so a row time-stamped late on FHAFIN's day still falls in range.
                    Campos = string.Format(@" and dateadd(dd, datediff(dd, 0, {0}), 0) BETWEEN dateadd(dd, datediff(dd, 0, '{1}'), 0) and dateadd(dd, datediff(dd, 0, '{2}'), 0)", QuoteIdentifier(Campo), EscapeSql(FHAINI), EscapeSql(FHAFIN));

                    if (Origen == "Todos")
                    {
                        Origenes = @" ";
                    }
                    else
                    {
                        Origenes = string.Format(" and origen ='{0}'", EscapeSql(Origen));
                    }

                }
                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                HeaderTableName = objMaestra.GetHeaderTableName(BookName);
                string HeaderTableNameDigitalizador = objMaestra.GetHeaderTableName("Digitalizador_Articulo69");

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    objSQL.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    objSQL.AppendLine(String.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =0", HeaderTableNameDigitalizador));
                    objSQL.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),[Message] nvarchar(max),Persona nvarchar(1000),FechaInicial nvarchar(100),FechaPublicacion nvarchar(100),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");
                    objSQL.AppendLine("declare @ID int");
                    objSQL.AppendLine("declare @RFC nvarchar(30)");
                    objSQL.AppendLine("set @ID =0");
                    objSQL.AppendLine("set @RFC =''");
                    objSQL.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    // The date and origin filters only decide which RFCs the cursor visits. The
                    // top 1 row chosen for each RFC comes from all its active rows, so the
                    // returned row may lie outside the date range or the origin.
                    objSQL.AppendLine(String.Format("SELECT distinct rfc from {0} where num_doc>0 {1} {2}", HeaderTableName, Campos, Origenes));
                    objSQL.AppendLine("OPEN #ListaNegra  ");
                    objSQL.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    objSQL.AppendLine("INTO @RFC");
                    objSQL.AppendLine("WHILE @@FETCH_STATUS = 0  ");
                    objSQL.AppendLine("BEGIN  ");
                    objSQL.AppendLine("insert into #Articulo69 ");
                    objSQL.AppendLine("select top 1 A69.num_doc,A69.rfc,A69.RazonSocial, A69.Tipo,A69.IsArticulo69,");
                    objSQL.AppendLine("A69.EstatusInvestigacion,A69.[Message],A69.Persona,A69.FechaInicial,A69.FechaPublicacion,A69.Origen,0,Dc.Adjunto");
                    objSQL.AppendLine(String.Format("from {0} A69", HeaderTableName));
                    objSQL.AppendLine(String.Format("left outer join  #DocDi Dc on A69.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC "));
                    objSQL.AppendLine(String.Format("where num_doc >0 and A69.RFC =@RFC order by A69.FHA_ALTA desc"));
                    objSQL.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    objSQL.AppendLine("END");
                    objSQL.AppendLine("CLOSE #ListaNegra");
                    objSQL.AppendLine("DEALLOCATE #ListaNegra ");
                    objSQL.AppendLine("select ID,RFC,RazonSocial,Tipo,IsArticulo69,EstatusInvestigacion,[Message],Persona,cast ((FechaInicial) as date )as FechaInicial,cast((FechaPublicacion) as date) as FechaPublicacion,Origen,Marcar,Adjuntos  from #Articulo69 ");
                    objSQL.AppendLine("order by ID,Origen");
                    objSQL.AppendLine("drop table #Articulo69");
                    objSQL.AppendLine("drop table #DocDi");
                    dtListanegra = SqlHelper.ExecuteDatatable(objSQL.ToString(), this.ConnectionString, 999);
                    return dtListanegra;
                }
                return dtListanegra;
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Método para validar si el último registro del RFC corresponde al tipo indicado
        /// </summary>
        /// <param name="RFC"></param>
        /// <param name="Tipo"></param>
        /// <returns></returns>
        public int ValidarRFC(string RFC, string Tipo)
        {
            DataTable dtValidacion = new DataTable();
            try
            {
                string[] Tipos = new string[] { "CANCELADOS", "CONDONADOS", "EXIGIBLES", "FIRMES", "NO LOCALIZADOS", "RETORNO INVERSIONES", "SENTENCIAS" };

                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };

                HeaderTableName = objMaestra.GetHeaderTableName(BookName);

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    // Reads only the newest active row for the RFC, ordered by FHA_ALTA.
                    String sql = String.Format("select top 1 num_doc,RFC,RazonSocial,Tipo,Message,Persona,FechaInicial,FechaPublicacion,EstatusInvestigacion,Origen from {0} where num_doc>0 and  rfc='{1}' order by FHA_ALTA desc;", HeaderTableName, EscapeSql(RFC));

                    dtValidacion = SqlHelper.ExecuteDatatable(sql, this.ConnectionString);

                    if (dtValidacion != null && dtValidacion.Rows.Count > 0)
                    {
                        foreach (DataRow Row in dtValidacion.Rows)
                        {
                            // The loop runs at most once: it returns that row's num_doc when its
                            // Tipo matches exactly, and 0 otherwise. For example, a newest Tipo of
                            // FIRMES checked against EXIGIBLES gives 0 even if an older EXIGIBLES
                            // row exists.
                            if (Row["Tipo"].ToString() == Tipo)
                                return Convert.ToInt32(Row["num_doc"].ToString());

                            return 0;
                        }
                    }
                    else
                    {
                        return 0;
                    }
                }

                // -1 means the book table was not found, which callers can tell apart from 0,
                // meaning no matching RFC or type.
                return -1;
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Método para cambiar el estatus de investigación de una lista de registros
        /// </summary>
        /// <param name="ListaID"></param>
        /// <param name="Estatus"></param>
        /// <returns></returns>
        public int CambiarEstatusInvestigacion(string ListaID, string Estatus)
        {
            try
            {
                CLS_EstatusInvestigacionInfo EstatusInvestigacionInfo = new CLS_EstatusInvestigacionInfo();

                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };

                String TableName = objMaestra.GetHeaderTableName(BookName);

                if (!String.IsNullOrEmpty(TableName))
                {
                    // ListaID must be comma-separated numbers, since ToIdList rejects anything
                    // else. @@ROWCOUNT returns how many rows changed, so 4,9 with both rows
                    // present gives 2.
                    String sql = String.Format("UPDATE {0} SET EstatusInvestigacion = '{1}' WHERE NUM_DOC in ({2}); SELECT @@ROWCOUNT;", TableName, EscapeSql(Estatus), ToIdList(ListaID));

                    return Convert.ToInt32(SqlHelper.ExecuteScalar(sql, this.ConnectionString));
                }

                return -1;
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Método para obtener el último registro de un RFC
        /// </summary>
        /// <param name="RFC"></param>
        /// <returns></returns>
        public DataTable ValidarEstatusRFC(string RFC)
        {
            DataTable dtEstatus = new DataTable();
            try
            {
                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };

                HeaderTableName = objMaestra.GetHeaderTableName(BookName);

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    // Returns the full newest active row for the RFC. The table is empty when the
                    // RFC is not listed, and the method returns null when the book table is
                    // missing.
                    String sql = String.Format("select top 1 * from {0} where num_doc>0 and rfc='{1}' order by FHA_ALTA desc;", HeaderTableName, EscapeSql(RFC));

                    dtEstatus = SqlHelper.ExecuteDatatable(sql, this.ConnectionString);

                    return dtEstatus;
                }

                return null;
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Método para obtener la lista de artículos 69 de los RFCs indicados
        /// </summary>
        /// <param name="ListaRFC"></param>
        /// <returns></returns>
        public DataTable GetListaRFC(string ListaRFC)
        {
            DataTable dtListanegra = new DataTable();
            System.Text.StringBuilder objSQL = new System.Text.StringBuilder();
            try
            {
                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                HeaderTableName = objMaestra.GetHeaderTableName(BookName);
                string HeaderTableNameDigitalizador = objMaestra.GetHeaderTableName("Digitalizador_Articulo69");

                // An empty RFC list becomes a single empty literal, so the IN clause matches
                // nothing and the result is an empty table rather than a SQL error.
                if (String.IsNullOrEmpty(ListaRFC)) ListaRFC = "''";

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    objSQL.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    objSQL.AppendLine(String.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =0", HeaderTableNameDigitalizador));
                    objSQL.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),[Message] nvarchar(max),Persona nvarchar(1000),FechaInicial nvarchar(100),FechaPublicacion nvarchar(100),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");
                    objSQL.AppendLine("declare @ID int");
                    objSQL.AppendLine("declare @RFC nvarchar(30)");
                    objSQL.AppendLine("set @ID =0");
                    objSQL.AppendLine("set @RFC =''");
                    objSQL.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    // Same one-row-per-RFC cursor as GetListaRFC(), limited to the RFCs in the
                    // list. Each list item is unquoted and escaped by QuoteSqlList.
                    objSQL.AppendLine(String.Format("SELECT distinct rfc from {0} where num_doc>0 and rfc in ({1})", HeaderTableName, QuoteSqlList(ListaRFC)));
                    objSQL.AppendLine("OPEN #ListaNegra  ");
                    objSQL.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    objSQL.AppendLine("INTO @RFC");
                    objSQL.AppendLine("WHILE @@FETCH_STATUS = 0  ");
                    objSQL.AppendLine("BEGIN  ");
                    objSQL.AppendLine("insert into #Articulo69 ");
                    objSQL.AppendLine("select top 1 A69.num_doc,A69.rfc,A69.RazonSocial,A69.Tipo,A69.IsArticulo69,");
                    objSQL.AppendLine("A69.EstatusInvestigacion,A69.[Message],A69.Persona,A69.FechaInicial,A69.FechaPublicacion,A69.Origen,0,Dc.Adjunto");
                    objSQL.AppendLine(String.Format("from {0} A69", HeaderTableName));
                    objSQL.AppendLine(String.Format("left outer join  #DocDi Dc on A69.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC "));
                    objSQL.AppendLine(String.Format("where num_doc >0 and A69.RFC =@RFC order by A69.FHA_ALTA desc"));
                    objSQL.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    objSQL.AppendLine("END");
                    objSQL.AppendLine("CLOSE #ListaNegra");
                    objSQL.AppendLine("DEALLOCATE #ListaNegra ");
                    objSQL.AppendLine("select ID,RFC,RazonSocial,Tipo,IsArticulo69,EstatusInvestigacion,[Message],Persona,cast ((FechaInicial) as date )as FechaInicial,cast((FechaPublicacion)as date) as FechaPublicacion,Origen,Marcar,Adjuntos from #Articulo69 ");
                    objSQL.AppendLine("order by ID,Origen");
                    objSQL.AppendLine("drop table #Articulo69");
                    objSQL.AppendLine("drop table #DocDi");
                    dtListanegra = SqlHelper.ExecuteDatatable(objSQL.ToString(), this.ConnectionString);

                    return dtListanegra;
                }
                return dtListanegra;
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Método para obtener la lista de artículos 69 de una sucursal
        /// </summary>
        /// <param name="ConexionSucursales"></param>
        /// <param name="Empresa"></param>
        /// <param name="Division"></param>
        /// <returns></returns>
        public DataTable GetListaRFCSucursales(string ConexionSucursales, string Empresa, string Division)
        {
            DataTable dtListanegra = new DataTable();
            System.Text.StringBuilder objSQL = new System.Text.StringBuilder();
            try
            {
                // Both the table lookup and the query use the branch connection passed in, not
                // this.ConnectionString. The resolved table name still replaces the shared
                // HeaderTableName field.
                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = ConexionSucursales };
                HeaderTableName = objMaestra.GetHeaderTableName(BookName);

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    objSQL.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),Origen nvarchar(50),Empresa nvarchar(2000),EstatusInvestigacion nvarchar(150),Usuario nvarchar(100),FechaCambio datetime,Division nvarchar(500))");
                    objSQL.AppendLine("declare @ID int");
                    objSQL.AppendLine("declare @RFC nvarchar(30)");
                    objSQL.AppendLine("set @ID =0");
                    objSQL.AppendLine("set @RFC =''");
                    objSQL.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    objSQL.AppendLine(String.Format("SELECT distinct rfc from {0} where num_doc>0", HeaderTableName));
                    objSQL.AppendLine("OPEN #ListaNegra  ");
                    objSQL.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    objSQL.AppendLine("INTO @RFC");
                    objSQL.AppendLine("WHILE @@FETCH_STATUS = 0  ");
                    objSQL.AppendLine("BEGIN  ");
                    objSQL.AppendLine("insert into #Articulo69 ");
                    // Empresa and Division are written into every row as literals, so rows from
                    // several branches can be merged and told apart by the caller.
                    objSQL.AppendLine(String.Format("select top 1 num_doc,rfc,RazonSocial,Tipo,Origen,'{0}',", EscapeSql(Empresa)));
                    // Usuario falls back to USUARIO when ULTIMOUSR is null or empty, and
                    // FechaCambio falls back to FHA_ALTA when FHA_CAMBIO is null or empty.
                    // Division is unquoted first, so a value already wrapped in quotes is not
                    // quoted twice.
                    objSQL.AppendLine(String.Format("EstatusInvestigacion,case when isnull(ULTIMOUSR ,'' )='' then USUARIO else ULTIMOUSR end , case when isnull(FHA_CAMBIO,'' )='' then FHA_ALTA else FHA_CAMBIO end, '{0}' ", EscapeSql(UnquoteSql(Division))));
                    objSQL.AppendLine(String.Format("from {0} where num_doc>0 and RFC=@RFC order by FHA_ALTA desc", HeaderTableName));
                    objSQL.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    objSQL.AppendLine("END");
                    objSQL.AppendLine("CLOSE #ListaNegra");
                    objSQL.AppendLine("DEALLOCATE #ListaNegra ");
                    objSQL.AppendLine("select *  from #Articulo69 order by ID");
                    objSQL.AppendLine("drop table #Articulo69");
                    dtListanegra = SqlHelper.ExecuteDatatable(objSQL.ToString(), ConexionSucursales);

                    return dtListanegra;
                }
                return dtListanegra;
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Método para obtener la lista de clientes
        /// </summary>
        /// <returns></returns>
        public List<CLS_ClientInfo> GetClients()
        {
            try
            {
                CLS_ClientDAL obj = new CLS_ClientDAL();

                return obj.GetClients();
            }
            catch (Exception ex) { throw new Exception(String.Format("CLS_Articulo69DAL.GetClients: {0}", ex.Message)); }
        }

        /// <summary>
        /// Método para saber si el RFC pertenece a proveedores o a clientes
        /// </summary>
        /// <param name="RFC"></param>
        /// <returns></returns>
        public string ValidarOrigenRFC(string RFC)
        {
            string Origen = string.Empty;
            DataTable dtOrigen = new DataTable();
            string TableClientes = string.Empty;
            string TableProveedores = string.Empty;
            try
            {
                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                TableProveedores = objMaestra.GetHeaderTableName("eSupplier");
                TableClientes = objMaestra.GetHeaderTableName("eClient");

                // Suppliers are checked first, so an RFC that is both a supplier and a client is
                // reported as Proveedores.
                if (!String.IsNullOrEmpty(TableProveedores))
                {
                    string sqlProveedores = String.Format("select * from {0} where num_doc>0 and  rfc='{1}'", TableProveedores, EscapeSql(RFC));
                    dtOrigen = SqlHelper.ExecuteDatatable(sqlProveedores, this.ConnectionString);

                    if (dtOrigen != null && dtOrigen.Rows.Count > 0)
                    {
                        return Origen = "Proveedores";
                    }
                }

                if (!String.IsNullOrEmpty(TableClientes))
                {
                    string sqlClientes = String.Format("select * from {0} where num_doc>0 and rfc='{1}';", TableClientes, EscapeSql(RFC));
                    dtOrigen = SqlHelper.ExecuteDatatable(sqlClientes, this.ConnectionString);

                    if (dtOrigen != null && dtOrigen.Rows.Count > 0)
                    {
                        return Origen = "Clientes";
                    }
                }

                // An empty string means the RFC was found in neither book. Any exception also ends
                // up as an empty string, so callers cannot tell a failure from a miss.
                return string.Empty;
            }
            catch (Exception) { return string.Empty; }
        }

        /// <summary>
        /// Combines the RFC list of GetListaRFC(string) with the date and origin filters of the
        /// four-argument overload. The filters again choose only the RFCs, and each RFC's newest
        /// active row is returned.
        /// </summary>
        public DataTable GetListaRFC(string FHAINI, string FHAFIN, string Campo, string Origen, string ListaRFC)
        {
            DataTable dtListanegra = new DataTable();
            System.Text.StringBuilder objSQL = new System.Text.StringBuilder();
            string Campos = string.Empty;
            string Origenes = string.Empty;
            string RFCs = string.Empty;

            try
            {
                if (Campo == "Todos")
                {
                    Campos = @" ";

                    if (Origen == "Todos")
                    {
                        Origenes = @" ";
                    }
                    else
                    {
                        Origenes = string.Format(" and origen ='{0}'", EscapeSql(Origen));
                    }
                }
                else
                {
                    Campos = string.Format(@" and dateadd(dd, datediff(dd, 0, {0}), 0) BETWEEN dateadd(dd, datediff(dd, 0, '{1}'), 0) and dateadd(dd, datediff(dd, 0, '{2}'), 0)", QuoteIdentifier(Campo), EscapeSql(FHAINI), EscapeSql(FHAFIN));

                    if (Origen == "Todos")
                    {
                        Origenes = @" ";
                    }
                    else
                    {
                        Origenes = string.Format(" and origen ='{0}'", EscapeSql(Origen));
                    }
                }
                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                HeaderTableName = objMaestra.GetHeaderTableName(BookName);
                string HeaderTableNameDigitalizador = objMaestra.GetHeaderTableName("Digitalizador_Articulo69");

                if (String.IsNullOrEmpty(ListaRFC)) ListaRFC = "''";

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    objSQL.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    objSQL.AppendLine(String.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =0", HeaderTableNameDigitalizador));
                    objSQL.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),[Message] nvarchar(max),Persona nvarchar(1000),FechaInicial nvarchar(100),FechaPublicacion nvarchar(100),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");
                    objSQL.AppendLine("declare @ID int");
                    objSQL.AppendLine("declare @RFC nvarchar(30)");
                    objSQL.AppendLine("set @ID =0");
                    objSQL.AppendLine("set @RFC =''");
                    objSQL.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    objSQL.AppendLine(String.Format("SELECT distinct rfc from {0} where num_doc>0 and rfc in({1}) {2} {3}", HeaderTableName, QuoteSqlList(ListaRFC), Campos, Origenes));
                    objSQL.AppendLine("OPEN #ListaNegra  ");
                    objSQL.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    objSQL.AppendLine("INTO @RFC");
                    objSQL.AppendLine("WHILE @@FETCH_STATUS = 0  ");
                    objSQL.AppendLine("BEGIN  ");
                    objSQL.AppendLine("insert into #Articulo69 ");
                    objSQL.AppendLine("select top 1 A69.num_doc,A69.rfc,A69.RazonSocial, A69.Tipo,A69.IsArticulo69,");
                    objSQL.AppendLine("A69.EstatusInvestigacion,A69.[Message],A69.Persona,A69.FechaInicial,A69.FechaPublicacion,A69.Origen,0,Dc.Adjunto");
                    objSQL.AppendLine(String.Format("from {0} A69", HeaderTableName));
                    objSQL.AppendLine(String.Format("left outer join  #DocDi Dc on A69.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC "));
                    objSQL.AppendLine(String.Format("where num_doc >0 and A69.RFC =@RFC order by A69.FHA_ALTA desc"));
                    objSQL.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    objSQL.AppendLine("END");
                    objSQL.AppendLine("CLOSE #ListaNegra");
                    objSQL.AppendLine("DEALLOCATE #ListaNegra ");
                    objSQL.AppendLine("select ID,RFC,RazonSocial,Tipo,IsArticulo69,EstatusInvestigacion,[Message],Persona,cast ((FechaInicial) as date )as FechaInicial,cast((FechaPublicacion) as date) as FechaPublicacion,Origen,Marcar,Adjuntos  from #Articulo69 ");
                    objSQL.AppendLine("order by ID,Origen");
                    objSQL.AppendLine("drop table #Articulo69");
                    objSQL.AppendLine("drop table #DocDi");
                    dtListanegra = SqlHelper.ExecuteDatatable(objSQL.ToString(), this.ConnectionString);
                    return dtListanegra;
                }
                return dtListanegra;
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }

        public int DeleteByRFC(string RFC)
        {
            try
            {
                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                HeaderTableName = objMaestra.GetHeaderTableName(BookName);

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    // Soft-deletes every active row of the RFC by negating its NUM_DOC. Rows that
                    // are already negative are left alone, so a second call does not flip them
                    // back to positive.
                    string SQL = String.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC >0 and RFC='{1}';", HeaderTableName, EscapeSql(RFC));
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(SQL, this.ConnectionString));
                }
                else
                {
                    return Int32.MinValue;
                }
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }


        /// <summary>
        /// Runs the whole download and import: create tables, load settings, download every list,
        /// read the publication dates, archive the files, load each file, run the merge script and
        /// mail the summary. It returns 1 on success; any failure is rethrown with the
        /// SaveIndividual prefix.
        /// </summary>
        public int LoadBlacklistIndividual()
        {
            string ret = "";
            try
            {

                // Runs the table-creation script from resources before anything else, so the
                // staging tables exist for TruncateTable and BulkIns in ProcessFiles.
                CreateTablesln();

                ConfigLN = LoadConfigLN();
                //Validación IDs de Descarga
                List<string> ListArchivos = new List<string>();
                // Each entry is "file name|table name". The part after | is also the destination
                // table for BulkIns, or the 69-B status name for the four status files. Index 0
                // must stay lista69b.csv, because the status files read dt_lista69b, which that
                // file fills.
                ListArchivos.Add("lista69b.csv|file69bcompleto");
                ListArchivos.Add("cancelados.csv|fileCancelados");
                ListArchivos.Add("condonadosMultas.csv|fileCondonadosMultas");
                ListArchivos.Add("condonadosMercantil.csv|fileCondonadosMercantil");
                ListArchivos.Add("condonadosRecargos.csv|fileCondonadosRecargos");
                ListArchivos.Add("condonadosDecreto.csv|fileCondonadosDecreto");
                ListArchivos.Add("retornoInversiones.csv|fileRetornoInversiones");
                ListArchivos.Add("exigibles.csv|fileExigibles");
                ListArchivos.Add("firmes.csv|fileFirmes");
                ListArchivos.Add("noLocalizados.csv|fileNoLocalizados");
                ListArchivos.Add("sentencias.csv|fileSentencias");
                ListArchivos.Add("eliminados.csv|fileEliminados");
                ListArchivos.Add("Definitivos.csv|Definitivo");
                ListArchivos.Add("Desvirtuados.csv|Desvirtuado");
                ListArchivos.Add("Presuntos.csv|Presunto");
                ListArchivos.Add("SentenciasFavorables.csv|Sentencia Favorable");

                // Both calls add columns to the instance tables, and a DataColumnCollection
                // rejects a duplicate name. A second run on the same instance therefore throws
                // here.
                EstructuraResult69B();

                EstructuraTablaPruebas();

                string Path = String.Format("{0}\\TEMP\\Articulo69\\Files\\", Application.StartupPath);
                string PathHistorial = String.Format("{0}\\TEMP\\Articulo69\\Historial\\", Application.StartupPath);

                // CreateDirectory does nothing when the folder already exists. Old copies are
                // deleted next, so a failed download cannot leave last run's file to be processed
                // again.
                Directory.CreateDirectory(Path);
                Directory.CreateDirectory(PathHistorial);

                foreach (String file in ListArchivos)
                {
                    DeleteFiles(Path, file);
                }

                // Downloads are tied to entries by position: entry i takes the text before | as
                // its file name. Reordering ListArchivos without reordering these calls saves
                // files under the wrong names.
                ExecDownload(ConfigLN.Listado69B, String.Format("{0}{1}", Path, ListArchivos[0].Substring(0, ListArchivos[0].IndexOf("|"))));
                ExecDownload(ConfigLN.Cancelados, String.Format("{0}{1}", Path, ListArchivos[1].Substring(0, ListArchivos[1].IndexOf("|"))));
                ExecDownload(ConfigLN.CondonadosMultas, String.Format("{0}{1}", Path, ListArchivos[2].Substring(0, ListArchivos[2].IndexOf("|"))));
                ExecDownload(ConfigLN.CondonadosConcursoMercantil, String.Format("{0}{1}", Path, ListArchivos[3].Substring(0, ListArchivos[3].IndexOf("|"))));
                ExecDownload(ConfigLN.CondonadosRecargos, String.Format("{0}{1}", Path, ListArchivos[4].Substring(0, ListArchivos[4].IndexOf("|"))));
                ExecDownload(ConfigLN.CondonadosDecreto, String.Format("{0}{1}", Path, ListArchivos[5].Substring(0, ListArchivos[5].IndexOf("|"))));
                ExecDownload(ConfigLN.RetornoInversiones, String.Format("{0}{1}", Path, ListArchivos[6].Substring(0, ListArchivos[6].IndexOf("|"))));
                ExecDownload(ConfigLN.Exigibles, String.Format("{0}{1}", Path, ListArchivos[7].Substring(0, ListArchivos[7].IndexOf("|"))));
                ExecDownload(ConfigLN.Firmes, String.Format("{0}{1}", Path, ListArchivos[8].Substring(0, ListArchivos[8].IndexOf("|"))));
                ExecDownload(ConfigLN.NoLocalizados, String.Format("{0}{1}", Path, ListArchivos[9].Substring(0, ListArchivos[9].IndexOf("|"))));
                ExecDownload(ConfigLN.Sentencias, String.Format("{0}{1}", Path, ListArchivos[10].Substring(0, ListArchivos[10].IndexOf("|"))));
                ExecDownload(ConfigLN.Eliminados, String.Format("{0}{1}", Path, ListArchivos[11].Substring(0, ListArchivos[11].IndexOf("|"))));
                ExecDownload(ConfigLN.Definitivos, String.Format("{0}{1}", Path, ListArchivos[12].Substring(0, ListArchivos[12].IndexOf("|"))));
                ExecDownload(ConfigLN.Desvirtuados, String.Format("{0}{1}", Path, ListArchivos[13].Substring(0, ListArchivos[13].IndexOf("|"))));
                ExecDownload(ConfigLN.Presuntos, String.Format("{0}{1}", Path, ListArchivos[14].Substring(0, ListArchivos[14].IndexOf("|"))));
                ExecDownload(ConfigLN.SentenciasFavorables, String.Format("{0}{1}", Path, ListArchivos[15].Substring(0, ListArchivos[15].IndexOf("|"))));

                // The publication dates are read before ProcessFiles runs, because ProcessFiles
                // stamps them into FHA_CAMBIO_SAT on every row.
                FechaPublicacionSAT_69B = VerificarFechaActualizaionSAT(ConfigLN.URLCatalogo69B, "Listado69B");
                FechaPublicacionSAT_69 = VerificarFechaActualizaionSAT(ConfigLN.URLCatalogo69, "Listado69");
                using (ZipFile zip = new ZipFile())
                {
                    zip.AddDirectory(Path);
                    // The archive name is LN- followed by the year, two-digit month and day, a
                    // hyphen and two-digit hour, minute and second. Two runs in the same second
                    // would write to the same name.
                    zip.Save(String.Format("{0}LN-{1}{2}{3}-{4}{5}{6}.zip", PathHistorial, DateTime.Now.Year, DateTime.Now.Month.ToString("D2"), DateTime.Now.Day.ToString("D2"), DateTime.Now.Hour.ToString("D02"), DateTime.Now.Minute.ToString("D2"), DateTime.Now.Second.ToString("D2")));
                }
                // Files are processed in list order. Each 69 file truncates its table and
                // bulk-loads it, while the four 69-B status files only add check rows.
                foreach (String file in ListArchivos)
                {
                    ProcessFiles(Path, file);
                }


                // The merge script returns an error message. An empty message makes the mailed
                // summary report success, and anything else marks it as an alert.
                string resultLN = InsertOrUpdateLN();

                EnviarResultadosDescargas(resultLN, ListArchivos);
                return 1;
            }
            catch (Exception ex)
            {
                // The ret variable is never assigned, so the message carries only the exception
                // text.
                string errorMsg = string.Format("CLS_ListanegraBAL.SaveIndividual: {0}; {1}", ex.Message, ret);
                Console.WriteLine(errorMsg);
                throw new Exception(errorMsg);
            }
        }

        void CreateTablesln()
        {
            try
            {
                // The script comes from the project's resources and runs as one non-query batch;
                // its affected-row count is not used.
                string query = Resources.script_CreateTablesLN.ToString();
                int i = SqlHelper.ExecuteNonQuery(query, this.ConnectionString);
            }
            catch (Exception ex) { throw new Exception(String.Format("CreateTablesln: {0}", ex.Message)); }
        }

        void ExecDownload(string url, string path)
        {
            try
            {
                bool cont = false;
                int consultas = 3;
                WebClient webc = new WebClient();
                // Tries up to three times and stops at the first success. If all three fail it
                // returns without an error, so no new file exists at the path when ProcessFiles
                // reads it.
                while (!cont && consultas > 0)
                {
                    try
                    {
                        webc.DownloadFile(url, path);
                        cont = true;
                    }
                    catch (Exception)
                    {
                        consultas = consultas - 1;
                    }
                }
            }
            catch (Exception ex) { throw new Exception(String.Format("ExecDownload: {0}", ex.Message)); }
        }

        CLS_ConfigListasNegrasInfo LoadConfigLN()
        {
            try
            {
                // A new settings object replaces the field on each call. The same instance is both
                // stored in ConfigLN and returned.
                ConfigLN = new CLS_ConfigListasNegrasInfo();
                ConfigLN.Listado69B = Settings.Default.Listado69B;
                ConfigLN.Listado69 = Settings.Default.Listado69;
                ConfigLN.Cancelados = Settings.Default.Cancelados;
                ConfigLN.CondonadosMultas = Settings.Default.CondonadosMultas;
                ConfigLN.CondonadosConcursoMercantil = Settings.Default.CondonadosConcursoMercantil;
                ConfigLN.CondonadosRecargos = Settings.Default.CondonadosRecargos;
                ConfigLN.CondonadosDecreto = Settings.Default.CondonadosDecreto;
                ConfigLN.RetornoInversiones = Settings.Default.RetornoInversiones;
                ConfigLN.Exigibles = Settings.Default.Exigibles;
                ConfigLN.Firmes = Settings.Default.Firmes;
                ConfigLN.NoLocalizados = Settings.Default.NoLocalizados;
                ConfigLN.Sentencias = Settings.Default.Sentencias;
                ConfigLN.Eliminados = Settings.Default.Eliminados;
                ConfigLN.URLCatalogo69 = Settings.Default.URLCatalogo69;
                ConfigLN.Definitivos = Settings.Default.Definitivos;
                ConfigLN.Desvirtuados = Settings.Default.Desvirtuados;
                ConfigLN.Presuntos = Settings.Default.Presuntos;
                ConfigLN.SentenciasFavorables = Settings.Default.SentenciasFavorables;
                ConfigLN.URLCatalogo69B = Settings.Default.URLCatalogo69B;
                ConfigLN.TemporalPath = Settings.Default.TempPath;
                ConfigLN.EmailArticulo69 = Settings.Default.EmailArticulo69;
                return ConfigLN;
            }
            catch (Exception)
            {
                throw new Exception("Error al cargar la configuracion");
            }
        }

        /// <summary>
        /// Método que crea estructura de Tabla Dt_Totales para guardar los resultados del reporte 
        /// </summary>
        public void EstructuraResult69B()
        {
            // Columns read by ProcessFiles and EnviarResultadosDescargas. Total and
            // TotalIndividual hold the two row counts being compared, and ColumExtras holds the
            // names of extra document columns joined with ;.
            Dt_Totales.Columns.Add("Estatus", typeof(String));
            Dt_Totales.Columns.Add("Articulo", typeof(String));
            Dt_Totales.Columns.Add("Total", typeof(Int32));
            Dt_Totales.Columns.Add("TotalIndividual", typeof(Int32));
            Dt_Totales.Columns.Add("Dif_Descargados", typeof(Int32));
            Dt_Totales.Columns.Add("ColumnasBD", typeof(Int32));
            Dt_Totales.Columns.Add("ColumnasDoc", typeof(Int32));
            Dt_Totales.Columns.Add("Dif_Columnas", typeof(Int32));
            Dt_Totales.Columns.Add("ColumExtras", typeof(String));
        }

        /// <summary>
        /// Método para crear una nueva tabla que detecte el estatus de todos los RFC
        /// </summary>
        public void EstructuraTablaPruebas()
        {
            // Each row holds one sample RFC per file. EnviarResultadosDescargas looks each RFC up
            // again and marks it Correcto or Incorrecto.
            Dt_Pruebas.Columns.Add("Archivo", typeof(String));
            Dt_Pruebas.Columns.Add("Estatus", typeof(String));
            Dt_Pruebas.Columns.Add("Articulo", typeof(String));
            Dt_Pruebas.Columns.Add("RFC", typeof(String));
            Dt_Pruebas.Columns.Add("Respuesta", typeof(String));
            Dt_Pruebas.Columns.Add("Resultado", typeof(String));
        }
        void DeleteFiles(string path, string file)
        {
            try
            {
                // Only the file-name part before | is used. A missing file is not an error.
                String[] ss = file.Split('|');
                String ArchivoName = ss[0];
                String FullPath = String.Format("{0}{1}", path, ArchivoName);
                if (File.Exists(FullPath))
                {
                    File.Delete(FullPath);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        // Metodo para recorrer listado de articulos 69 descargados
        void ProcessFiles(string path, string file)
        {
            // The entry is split into the file name and the table or status name, for example
            // cancelados.csv and fileCancelados.
            String[] ss = file.Split('|');
            String ArchivoName = ss[0];
            String BookNameP = ss[1];
            try
            {
                string today = DateTime.Now.ToShortDateString();
                // The four 69-B status names have no table of their own and only produce check
                // rows, so only real staging tables are truncated before they are reloaded.
                if (BookNameP != "Definitivo" && BookNameP != "Desvirtuado" && BookNameP != "Presunto" && BookNameP != "Sentencia Favorable")
                {
                    TruncateTable(BookNameP);
                }
                DataTable dt = new DataTable();
                String FullPath = String.Format("{0}{1}", path, ArchivoName);
                // The CSV is read as a table with unnamed columns, then padded to at least seven
                // columns so the 69 branch can read indexes 0 to 6 even from short files. The 69-B
                // branch reads up to index 13 and needs the file itself to have that many columns.
                DataTable csvData = CLS_Excel.GetCSVFileData(FullPath);
                while (csvData.Columns.Count < 7)
                {
                    csvData.Columns.Add();
                }
                #region Proceso de informacion para 69-B

                // Matched by file name, not by table name. BookNameLista69B remembers the table so
                // the status files can later count its columns.
                if (ArchivoName == "lista69b.csv")
                {
                    BookNameLista69B = BookNameP;
                    String[] LineasLs = System.IO.File.ReadAllLines(FullPath);
                    // The first line is read directly from disk, and only its first
                    // comma-separated field is used for the document's publication text.
                    String[] ColumnsLn = LineasLs[0].Split(new string[] { "," }, StringSplitOptions.RemoveEmptyEntries);
                    // Takes the first field from its 28th character onward. A first field shorter
                    // than 27 characters makes Substring throw and stops the file.
                    FechaPublicacionDOC_69B = ColumnsLn[0].Substring(27);

                    dt.Columns.Add("CVE_ENC");
                    dt.Columns.Add("FHA_ALTA", typeof(System.DateTime));
                    dt.Columns.Add("USUARIO");
                    dt.Columns.Add("RFC");
                    dt.Columns.Add("Nombre");
                    dt.Columns.Add("Tipo");
                    dt.Columns.Add("Infosatpresunto");
                    dt.Columns.Add("Infodofpresunto");
                    dt.Columns.Add("Infodesvirtuaron");
                    dt.Columns.Add("Infodefinitivo");
                    dt.Columns.Add("fhasatpresunto");
                    dt.Columns.Add("fhadofpresunto");
                    dt.Columns.Add("fhasatdesvirtuaron");
                    dt.Columns.Add("fhadofdesvirtuaron");
                    dt.Columns.Add("fhasatdefinitivos");
                    dt.Columns.Add("fhadofdefinitivos");
                    dt.Columns.Add("Descargado", typeof(bool));
                    dt.Columns.Add("FHA_CAMBIO");
                    dt.Columns.Add("FHA_CAMBIO_SAT");
                    dt.Columns.Add("FHA_CAMBIO_DOC");
                    int val;

                    foreach (DataRow Registro in csvData.Rows)
                    {
                        // Only rows whose first field parses as an integer are kept, which skips
                        // header and note lines.
                        if (Int32.TryParse(Registro[0].ToString(), out val))
                        {
                            DataRow dr = dt.NewRow();
                            // FHA_ALTA is today's date with the time removed, because
                            // ToShortDateString and Convert.ToDateTime both use the current
                            // culture. isVerifiedToday compares against such a date.
                            dr["FHA_ALTA"] = Convert.ToDateTime(today);
                            dr["USUARIO"] = "LORVAVEX";
                            // The file's column order differs from dt's. For example, index 5
                            // feeds fhasatpresunto and index 6 feeds Infodofpresunto, so these
                            // indexes are the mapping. Apostrophes are removed from names.
                            dr["RFC"] = Registro[1].ToString();
                            dr["Nombre"] = Registro[2].ToString().Replace("'", "");
                            dr["Tipo"] = Registro[3].ToString();
                            dr["Infosatpresunto"] = Registro[4].ToString();
                            dr["Infodofpresunto"] = Registro[6].ToString();
                            dr["Infodesvirtuaron"] = Registro[9].ToString();
                            dr["Infodefinitivo"] = Registro[11].ToString();
                            dr["fhasatpresunto"] = Registro[5].ToString();
                            dr["fhadofpresunto"] = Registro[7].ToString();
                            dr["fhasatdesvirtuaron"] = Registro[8].ToString();
                            dr["fhadofdesvirtuaron"] = Registro[10].ToString();
                            dr["fhasatdefinitivos"] = Registro[12].ToString();
                            dr["fhadofdefinitivos"] = Registro[13].ToString();
                            dr["Descargado"] = false;
                            dr["FHA_CAMBIO"] = null;
                            dr["FHA_CAMBIO_SAT"] = FechaPublicacionSAT_69B;
                            dr["FHA_CAMBIO_DOC"] = FechaPublicacionDOC_69B;
                            dt.Rows.Add(dr);
                        }
                    }
                    // Kept for the status files processed later in the same run. Their Compute and
                    // Select calls depend on its Tipo column.
                    dt_lista69b = dt;
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        // SqlBulkCopy without column mappings matches by position, so dt's column
                        // order has to follow the table's.
                        BulkIns(dt, BookNameP);
                    }
                }
                #endregion
                else
                {
                    if (BookNameP == "Definitivo" || BookNameP == "Desvirtuado" || BookNameP == "Presunto" || BookNameP == "Sentencia Favorable")
                    {

                        int TotalDatabLN = 0;
                        int TotalDatabLN_TMP = 0;
                        DataRow dr_Tot = Dt_Totales.NewRow();
                        DataRow[] drNew;
                        string RFC = string.Empty;
                        // The database-side count is the number of master 69-B rows whose Tipo
                        // equals this status name.
                        object result = dt_lista69b.Compute("count(RFC)", String.Format("Tipo = '{0}'", BookNameP));
                        if (result != null && result != DBNull.Value)
                            TotalDatabLN = Convert.ToInt32(result);
                        Dt_TMP = CLS_Excel.GetCSVFileData(FullPath);
                        // The file-side count is the number of rows in the status file whose F4
                        // equals the status name. The existing comment's example applies once both
                        // counts are known.
                        object result_tmp = Dt_TMP.Compute("count(F2)", String.Format("F4 = '{0}'", BookNameP));
                        if (result_tmp != null && result_tmp != DBNull.Value)
                            TotalDatabLN_TMP = Convert.ToInt32(result_tmp);
                        // The first matching RFC becomes the one sample checked by
                        // EnviarResultadosDescargas. A file with no matching rows adds no check
                        // row.
                        drNew = Dt_TMP.Select(String.Format("F4 = '{0}'", BookNameP));
                        if (drNew.Length > 0)
                        {
                            RFC = drNew[0]["F2"].ToString();
                            DataRow dr = Dt_Pruebas.NewRow();
                            dr["Archivo"] = ArchivoName;
                            dr["Estatus"] = BookNameP;
                            dr["Articulo"] = "69-B";
                            dr["RFC"] = RFC;
                            dr["Respuesta"] = "";
                            dr["Resultado"] = "";
                            Dt_Pruebas.Rows.Add(dr);
                        }
                        // 69-B files have their header on the third line. Columns are counted
                        // against the master 69-B table remembered in BookNameLista69B, not
                        // against a table named after the status.
                        List<string> ListCol = VerificarColumnasDocAndBD(FullPath, 3, BookNameLista69B);
                        dr_Tot["Estatus"] = BookNameP;
                        dr_Tot["Articulo"] = "69B";
                        dr_Tot["Total"] = TotalDatabLN;
                        dr_Tot["TotalIndividual"] = TotalDatabLN_TMP;
                        // Dif_Descargados is the absolute difference between Total and
                        // TotalIndividual. For example, 120 and 118 give 2.
                        dr_Tot["Dif_Descargados"] = (TotalDatabLN - TotalDatabLN_TMP) < 0 ? (TotalDatabLN - TotalDatabLN_TMP) * -1 : TotalDatabLN - TotalDatabLN_TMP;
                        dr_Tot["ColumnasBD"] = ListCol[0];
                        dr_Tot["ColumnasDoc"] = ListCol[1];
                        dr_Tot["Dif_Columnas"] = ListCol[2];
                        dr_Tot["ColumExtras"] = ListCol[3];
                        Dt_Totales.Rows.Add(dr_Tot);
                    }
                    else
                    {

                        #region Proceso de informacion para 69 
                        dt.Columns.Add("CVE_ENC");
                        dt.Columns.Add("FHA_ALTA", typeof(System.DateTime));
                        dt.Columns.Add("USUARIO");
                        dt.Columns.Add("RFC");
                        dt.Columns.Add("Nombre");
                        dt.Columns.Add("Tipo");
                        dt.Columns.Add("Persona");
                        dt.Columns.Add("FechaIni");
                        dt.Columns.Add("Monto");
                        dt.Columns.Add("FechaPub");
                        dt.Columns.Add("Eliminado", typeof(bool));
                        dt.Columns.Add("Descargado", typeof(bool));
                        dt.Columns.Add("FechaEliminacion");
                        dt.Columns.Add("FHA_CAMBIO");
                        dt.Columns.Add("FHA_CAMBIO_SAT");
                        dt.Columns.Add("FHA_CAMBIO_DOC");

                        foreach (DataRow Registro in csvData.Rows)
                        {
                            // Rows with an empty type field are skipped, and so are rows whose
                            // type contains SUPUESTO.
                            if (!String.IsNullOrEmpty(Registro[3].ToString()))
                            {
                                if (!Registro[3].ToString().Contains("SUPUESTO"))
                                {
                                    DataRow dr = dt.NewRow();
                                    dr["FHA_ALTA"] = Convert.ToDateTime(today);
                                    dr["USUARIO"] = "LORVAVEX";
                                    dr["RFC"] = Registro[0].ToString();
                                    dr["Nombre"] = Registro[1].ToString().Replace("'", "");
                                    dr["Tipo"] = Registro[3].ToString();
                                    dr["Persona"] = Registro[2].ToString();
                                    dr["FechaIni"] = Registro[4].ToString();
                                    dr["Monto"] = Registro[5].ToString();
                                    dr["FechaPub"] = Registro[6].ToString();
                                    dr["Eliminado"] = false;
                                    dr["Descargado"] = false;
                                    dr["FechaEliminacion"] = null;
                                    dr["FHA_CAMBIO"] = null;
                                    dr["FHA_CAMBIO_SAT"] = FechaPublicacionSAT_69;
                                    // 69 files carry no document publication date, so
                                    // FHA_CAMBIO_DOC is stored empty, unlike the 69-B rows.
                                    dr["FHA_CAMBIO_DOC"] = "";
                                    dt.Rows.Add(dr);
                                }
                            }
                        }
                        #endregion
                        DataRow dr_Tot = Dt_Totales.NewRow();

                        // Only the rows kept by the filter above are counted.
                        Totales69 += dt.Rows.Count;
                        if (dt.Rows.Count > 0)
                        {
                            // The sample for checking is the first loaded row, and its Tipo
                            // becomes the status it is compared against.
                            string Estatus = dt.Rows[0]["Tipo"].ToString();
                            DataRow dr = Dt_Pruebas.NewRow();
                            dr["Archivo"] = ArchivoName;
                            dr["Estatus"] = Estatus;
                            dr["Articulo"] = "69";
                            dr["RFC"] = dt.Rows[0]["RFC"].ToString();
                            dr["Respuesta"] = "";
                            dr["Resultado"] = "";
                            Dt_Pruebas.Rows.Add(dr);
                        }
                        // 69 files have their header on the first line, and they are compared
                        // against their own staging table.
                        List<string> ListCol = VerificarColumnasDocAndBD(FullPath, 0, BookNameP);
                        dr_Tot["Estatus"] = BookNameP;
                        dr_Tot["Articulo"] = "69";
                        // Both totals come from the same table, so Dif_Descargados is always 0 for
                        // 69 files. Only the column check can raise an alert for them.
                        dr_Tot["Total"] = dt.Rows.Count;
                        dr_Tot["TotalIndividual"] = dt.Rows.Count;
                        dr_Tot["Dif_Descargados"] = 0;
                        dr_Tot["ColumnasBD"] = ListCol[0];
                        dr_Tot["ColumnasDoc"] = ListCol[1];
                        dr_Tot["Dif_Columnas"] = ListCol[2];
                        dr_Tot["ColumExtras"] = ListCol[3];
                        Dt_Totales.Rows.Add(dr_Tot);
                        if (dt != null && dt.Rows.Count > 0)
                        {
                            BulkIns(dt, BookNameP);
                        }
                    }
                }
            }
            catch (Exception ex) { throw new Exception("Process File " + ArchivoName + ": " + ex.Message); }
        }

        public void EnviarResultadosDescargas(string Msg, List<string> ListArchivos)
        {
            try
            {
                DataRow[] dr_Totales, dr_TotalesB;
                String ResultTablas = String.Empty;
                String ResultTablasB = String.Empty;
                String ResultVerificacion = String.Empty;
                // Rows are split by the Articulo value set in ProcessFiles: '69' for the
                // individual lists and '69B' for the status checks.
                dr_Totales = Dt_Totales.Select("Articulo='69'");
                dr_TotalesB = Dt_Totales.Select("Articulo='69B'");
                System.Text.StringBuilder builder = new System.Text.StringBuilder();
                Boolean AlertType = false;
                foreach (DataRow dr in dr_Totales)
                {
                    builder.AppendFormat("<TR>{0}", Environment.NewLine);
                    // Removes the file prefix from the table name for display, so fileExigibles
                    // shows as Exigibles.
                    builder.AppendFormat("<TD WIDTH=150>{0}</TD>{1}", dr["Estatus"].ToString().Replace("file", ""), Environment.NewLine);
                    builder.AppendFormat("<TD WIDTH=150>{0}</TD>{1}", dr["Total"].ToString(), Environment.NewLine);
                    builder.AppendFormat("<TD WIDTH=150>{0}</TD>{1}", dr["TotalIndividual"].ToString(), Environment.NewLine);
                    builder.AppendFormat("<TD WIDTH=95>{0}</TD>{1}", dr["Dif_Descargados"].ToString(), Environment.NewLine);
                    builder.AppendFormat("<TD WIDTH=107>{0}</TD>{1}", dr["ColumnasBD"].ToString(), Environment.NewLine);
                    builder.AppendFormat("<TD WIDTH=107>{0}</TD>{1}", dr["ColumnasDoc"].ToString(), Environment.NewLine);
                    builder.AppendFormat("<TD WIDTH=82>{0}</TD>{1}", dr["Dif_Columnas"].ToString(), Environment.NewLine);
                    builder.AppendFormat("<TD WIDTH=200>{0}</TD>{1}", dr["ColumExtras"].ToString(), Environment.NewLine);
                    builder.AppendFormat("</TR>{0}", Environment.NewLine);
                    // Any non-zero count or column difference switches AlertType on. The flag only
                    // ever moves from false to true.
                    if (dr["Dif_Descargados"].ToString() != "0" || dr["Dif_Columnas"].ToString() != "0")
                    {
                        if (!AlertType)
                        {
                            AlertType = true;
                        }
                    }
                }

                ResultTablas = builder.ToString();
                builder = new System.Text.StringBuilder();
                foreach (DataRow dr in dr_TotalesB)
                {
                    builder.AppendFormat("<TR>{0}", Environment.NewLine);
                    builder.AppendFormat("<TD WIDTH=114>{0}</TD>{1}", dr["Estatus"].ToString(), Environment.NewLine);
                    builder.AppendFormat("<TD WIDTH=100>{0}</TD>{1}", dr["Total"].ToString(), Environment.NewLine);
                    builder.AppendFormat("<TD WIDTH=130>{0}</TD>{1}", dr["TotalIndividual"].ToString(), Environment.NewLine);
                    builder.AppendFormat("<TD WIDTH=95>{0}</TD>{1}", dr["Dif_Descargados"].ToString(), Environment.NewLine);
                    builder.AppendFormat("<TD WIDTH=107>{0}</TD>{1}", dr["ColumnasBD"].ToString(), Environment.NewLine);
                    builder.AppendFormat("<TD WIDTH=107>{0}</TD>{1}", dr["ColumnasDoc"].ToString(), Environment.NewLine);
                    builder.AppendFormat("<TD WIDTH=82>{0}</TD>{1}", dr["Dif_Columnas"].ToString(), Environment.NewLine);
                    builder.AppendFormat("<TD WIDTH=200>{0}</TD>{1}", dr["ColumExtras"].ToString(), Environment.NewLine);
                    builder.AppendFormat("</TR>{0}", Environment.NewLine);
                    if (dr["Dif_Descargados"].ToString() != "0" || dr["Dif_Columnas"].ToString() != "0")
                    {
                        if (!AlertType)
                        {
                            AlertType = true;
                        }
                    }
                }
                ResultTablasB = builder.ToString();
                builder = new System.Text.StringBuilder();
                string RowValidacion = string.Empty;
                string Resultado = string.Empty;

                if (Dt_Pruebas.Rows.Count > 0)
                {
                    foreach (DataRow dr in Dt_Pruebas.Rows)
                    {
                        builder.AppendFormat("<TR>{0}", Environment.NewLine);
                        builder.AppendFormat("<TD WIDTH=146>{0}</TD>{1}", dr["Archivo"].ToString(), Environment.NewLine);
                        builder.AppendFormat("<TD WIDTH=144>{0}</TD>{1}", dr["Estatus"].ToString(), Environment.NewLine);
                        builder.AppendFormat("<TD WIDTH=85>{0}</TD>{1}", dr["Articulo"].ToString(), Environment.NewLine);
                        builder.AppendFormat("<TD WIDTH=129>{0}</TD>{1}", dr["RFC"].ToString(), Environment.NewLine);

                        // Each sample RFC is looked up again in the list that matches its article.
                        if (dr["Articulo"].ToString() == "69")
                            Resultado = GetAriculo69(dr["RFC"].ToString());
                        else
                            Resultado = GetArticulo69B(dr["RFC"].ToString());

                        // For eliminados.csv an empty lookup result is the expected outcome. For
                        // every other file the result must equal the stored status after trimming.
                        if (dr["Archivo"].ToString() == "eliminados.csv")
                            RowValidacion = Resultado.Trim() == string.Empty ? "Correcto" : "Incorrecto";
                        else
                            RowValidacion = Resultado.Trim() == dr["Estatus"].ToString().Trim() ? "Correcto" : "Incorrecto";

                        builder.AppendFormat("<TD WIDTH=124>{0}</TD>{1}", Resultado, Environment.NewLine);
                        builder.AppendFormat("<TD WIDTH=92>{0}</TD>{1}", RowValidacion, Environment.NewLine);
                        builder.AppendFormat("</TR>{0}", Environment.NewLine);
                        if (RowValidacion == "Incorrecto")
                        {
                            if (!AlertType)
                            {
                                AlertType = true;
                            }
                        }
                    }
                }

                ResultVerificacion = builder.ToString();
                string msg = "";
                // An empty merge message means success. Any other text is shown in red and forces
                // the alert subject.
                if (string.IsNullOrEmpty(Msg))
                {
                    msg = "<b>Resultados de Importacion: </b> <font color='#000099'><b>Importacion Satisfactoria.</b></font>";
                }
                else
                {
                    msg = String.Format("<b>Resultados de Importacion: </b> <font color='#FF0000'> <b>Error ({0})</b></font>", Msg);
                    AlertType = true;
                }

                // The HTML template's placeholders are replaced one by one. Each @... token must
                // appear in the resource for its section to show up.
                String Body = Resources.BodyListasNegrasResumen.Replace("@TituloEncabezado", "Tabla de diferencias en resultados de descargas e importacion de las lista negras 69 y 69B.");
                Body = Body.Replace("@ResImp", msg);
                Body = Body.Replace("@TituloB", "Resumen Listado de contribuyentes (Artículo 69-B del Código Fiscal de la Federación)");
                Body = Body.Replace("@Titulo69", "Resumen Listado de contribuyentes (Artículo 69 del Código Fiscal de la Federación)");
                Body = Body.Replace("@Row69", ResultTablas);
                Body = Body.Replace("@RowB", ResultTablasB);
                Body = Body.Replace("@RowVer", ResultVerificacion);

                // String.Split always returns at least one element, so the count check passes
                // whenever EmailArticulo69 is not null. Mail is then sent if the SMTP
                // configuration loads.
                List<string> emailList = ConfigLN.EmailArticulo69.Split(';').ToList();

                if (emailList != null && emailList.Count > 0)
                {
                    CLS_ClientConfiguration ClientConfiguration = new CLS_ClientConfiguration();

                    CLS_EstuderConfigurationInfo EstuderConfigurationInfo = ClientConfiguration.GetConfig();

                    if (EstuderConfigurationInfo != null)
                    {
                        string subject = "Resumen de Diferencias en lista Negras";
                        string body = "Resumen de Diferencia de descargas de listas negras del articulo 69 y 69-B";

                        // The first configured address is also the sender. Both the subject and
                        // the plain body get the Alerta prefix when AlertType is set.
                        CLS_Email.SendEmailMessage(EstuderConfigurationInfo.SmtpServer, EstuderConfigurationInfo.SmtpPort, EstuderConfigurationInfo.SmtpLogin, EstuderConfigurationInfo.SmtpPass, emailList[0], AlertType ? "Alerta " + subject : subject, emailList, AlertType ? "Alerta " + body : body, Body);
                    }
                }
            }
            catch (Exception ex)
            {
                string errorMsg = string.Format("CLS_ListanegraBAL.EnviarResultadosDescargas: {0}; {1}", ex.Message, Msg);
                Console.WriteLine(errorMsg);
                throw new Exception(String.Format("EnviarResultadosDescargas: {0}", errorMsg));
            }
        }

        /// <summary>
        /// Método para verificar fecha de actualización
        /// </summary>
        /// <param name="URL"></param>
        /// <returns></returns>
        public String VerificarFechaActualizaionSAT(String URL, String Articulo)
        {
            WebClient webC = new WebClient();
            String FechaDeActualizacion = String.Empty;
            // Removes the vinculo.html?page= part so that the page itself is fetched rather than
            // its link wrapper.
            String URLNEW = URL.Replace("vinculo.html?page=", "");
            String Result = webC.DownloadString(URLNEW);
            // The page is saved to a text file named after Articulo under ConfigLN.DescargasPath,
            // then read back line by line. The file is deleted before writing and again after
            // reading.
            String Archivo = String.Format("{0}{1}.txt", ConfigLN.DescargasPath, Articulo);
            if (File.Exists(Archivo))
            {
                File.Delete(Archivo);
            }
            using (StreamWriter outputFile = File.CreateText(Archivo))
            {
                outputFile.WriteLine(Result);
            }

            using (StreamReader reader = new StreamReader(Archivo))
            {
                String linea;
                Boolean Bandera = false;
                // Stops at the first line that has both the auto-style2 cell and the update text.
                // When no line matches, the loop ends at end of file and the method returns an
                // empty string.
                while (Bandera == false)
                {
                    linea = reader.ReadLine();
                    if (linea == null) break;
                    if (linea.Contains("<td class=\"auto-style2\" ") && linea.Contains("Información actualizada"))
                    {
                        Bandera = true;
                        // The line is split on > and element 1 is the cell text. The fixed prefix,
                        // all periods and the trailing </td are then removed, leaving the date
                        // text stored in FHA_CAMBIO_SAT.
                        string[] Line = linea.Split(new string[] { ">" }, StringSplitOptions.RemoveEmptyEntries);
                        FechaDeActualizacion = Line[1].ToString().Replace("Información actualizada al ", "").Replace(".", "").Replace("</td", "");
                    }
                }
                reader.Close();
            }
            if (File.Exists(Archivo))
            {
                File.Delete(Archivo);
            }
            return FechaDeActualizacion;
        }

        /// <summary>
        /// Método para verificar columnas de Layout origianl contra el de base de datos se debe mandar el contepo del Estatus menos Definitivos.
        /// </summary>
        /// <param name="FilePath"></param>
        /// <param name="Fila"></param>
        /// <param name="BookNameP"></param>
        /// <returns></returns>
        public List<string> VerificarColumnasDocAndBD(string FilePath, int Fila, string BookNameP)
        {
            int Dif_Columnas = 0; int TotalColumnas_Doc = 0; int TotalColumnasBD = 0;
            List<string> ListColumns = new List<string>();
            // The file is read with code page 1252 so that accented header names decode as single
            // bytes.
            System.IO.StreamReader Reader = new System.IO.StreamReader(FilePath, Encoding.GetEncoding(1252));
            String[] Columns = new string[] { "" };
            string ColDif = "";
            // With Fila 0 the header is the first line, and every non-empty field counts as a
            // column.
            if (Fila == 0)
            {
                Columns = Reader.ReadLine().Split(',');
                foreach (String Columna in Columns)
                {
                    if (!String.IsNullOrEmpty(Columna))
                        TotalColumnas_Doc++;
                }
            }
            else
            {
                // With Fila above 0, lines are read until line Fila, and only that line's
                // non-empty fields are counted.
                for (int i = 1; i <= Fila; i++)
                {
                    Columns = Reader.ReadLine().Split(',');
                    if (Fila == i)
                    {
                        foreach (String Columna in Columns)
                        {
                            if (!String.IsNullOrEmpty(Columna))
                                TotalColumnas_Doc++;
                        }
                        // One is taken off the header count on that line. For example, a third
                        // line with four non-empty names gives 3.
                        TotalColumnas_Doc--;
                    }
                }
            }
            Reader.Close();
            // Uses the TotalColumnasBD method, not the local variable of the same name. The result
            // list is database count, document count, absolute difference and extra names, in that
            // order.
            TotalColumnasBD = this.TotalColumnasBD(BookNameP);
            Dif_Columnas = ((TotalColumnas_Doc - TotalColumnasBD) < 0 ? (TotalColumnas_Doc - TotalColumnasBD) * -1 : TotalColumnas_Doc - TotalColumnasBD);
            ListColumns.Add(TotalColumnasBD.ToString());
            ListColumns.Add(TotalColumnas_Doc.ToString());
            ListColumns.Add(Dif_Columnas.ToString());
            if (Dif_Columnas != 0)
            {
                // Lists the header names from index TotalColumnasBD up to TotalColumnas_Doc, within
                // the header. When the document has fewer columns than the database, nothing is
                // listed.
                for (int i = TotalColumnasBD; i <= TotalColumnas_Doc && i < Columns.Length; i++)
                {
                    // Each extra name is cleaned by RemoveSpecialCharacters and followed by ;.
                    ColDif = ColDif + RemoveSpecialCharacters(Columns[i].ToString()) + ";";
                }
                // Removes the final ;, so extras Monto and Nota give Monto;Nota.
                if (ColDif.Length > 0) ColDif = ColDif.Substring(0, ColDif.Length - 1);
            }
            ListColumns.Add(ColDif);
            return ListColumns;
        }

        public String RemoveSpecialCharacters(String Str)
        {
            try
            {
                if (!String.IsNullOrWhiteSpace(Str))
                {
                    // The text is encoded with the ISO-8859-8 code page and the bytes are decoded
                    // as UTF-8. Characters that code page cannot hold are changed by the encoder's
                    // fallback before filtering.
                    byte[] bytes = Encoding.GetEncoding("ISO-8859-8").GetBytes(Str);
                    String newString = Encoding.UTF8.GetString(bytes);
                    // Everything outside ASCII letters, digits and underscore is removed, so Fecha
                    // Pub becomes FechaPub.
                    Regex rgx = new Regex("[^a-zA-Z0-9_]");
                    return rgx.Replace(newString, String.Empty);
                }
                return "";
            }
            catch (Exception ex) { throw new Exception(String.Format("RemoveSpecialCharacters: {0}", ex.Message)); }
        }
        /// <summary>
        /// Método para vericar existencia de Articulo 69-B
        /// </summary>
        /// <param name="RFC"></param>
        /// <returns></returns>
        public String GetArticulo69B(String RFC)
        {
            try
            {
                return "";
            }
            catch (Exception ex) { return ex.ToString(); }
        }
        /// <summary>
        /// Método para verificar existencia de Articulo 69
        /// </summary>
        /// <param name="RFC"></param>
        /// <returns></returns>
        public String GetAriculo69(String RFC)
        {
            try
            {
                return "";
            }
            catch (Exception ex) { return ex.ToString(); }
        }

        public string InsertOrUpdateLN()
        {
            try
            {
                String query = Resources.UpdateOrInsertLN.ToString();
                DataTable dt = SqlHelper.ExecuteDatatable(query, this.ConnectionString);
                // The merge script must return at least one row with an ErrMessage column; an
                // empty result makes Rows[0] throw.
                return dt.Rows[0]["ErrMessage"].ToString();
            }
            catch (Exception ex) { throw new Exception("InsertOrUpdateLN: " + ex.Message); }
        }
        public void BulkIns(DataTable dt, string TableName)
        {
            // Writes every row of dt to the table named TableName in one bulk copy. Without column
            // mappings, columns are matched by position.
            using (SqlBulkCopy bulkCopy = new SqlBulkCopy(this.ConnectionString))
            {
                bulkCopy.DestinationTableName = TableName;
                bulkCopy.WriteToServer(dt);
                bulkCopy.Close();
            }
        }
        public void TruncateTable(string TableName)
        {
            try
            {
                // The table name is placed into the statement as it is given. Callers pass the
                // fixed names from ListArchivos.
                String Query = String.Format("truncate table {0}", TableName);
                SqlHelper.ExecuteNonQuery(Query, this.ConnectionString);
            }
            catch (Exception ex) { throw new Exception("TruncateTable: " + ex.Message); }
        }
        public int TotalColumnasBD(String BookNameP)
        {
            string ExceptionCol = "";
            String _conn = this.ConnectionString;
            // For these four books the database count also excludes Monto and FechaPub, and for
            // fileEliminados it excludes FechaPub.
            if (BookNameP == "fileExigibles" || BookNameP == "fileFirmes" || BookNameP == "fileNoLocalizados" || BookNameP == "fileSentencias")
            {
                ExceptionCol = @",'Monto','FechaPub'";
            }
            if (BookNameP == "fileEliminados")
            {
                ExceptionCol = @",'FechaPub'";
            }
            // Counts the table's columns after removing the bookkeeping ones that ProcessFiles
            // adds itself, so the number can be compared with the header count of the downloaded
            // file.
            String sql = String.Format("SELECT count(*) FROM Information_Schema.Columns WHERE TABLE_NAME = '{0}' and COLUMN_NAME not in ('CVE_ENC','FHA_ALTA','Usuario','FHA_CAMBIO','Descargado','FHA_CAMBIO_SAT','FHA_CAMBIO_DOC','Eliminado','FechaEliminacion' {1})", BookNameP, ExceptionCol);
            object count = SqlHelper.ExecuteScalar(sql, _conn);
            return Convert.ToInt32(count);
        }

        /// <summary>
        /// Rebuilds the RFCArticulo69 book from LN69, keeping only listed RFCs that are also
        /// clients or suppliers, then returns the rebuilt rows. tipo 0 fills both origins, tipo 1
        /// only Proveedores and tipo 2 only Clientes. The method returns null when nothing was
        /// found.
        /// </summary>
        public DataTable GetBoletinados(int tipo)
        {
            try
            {
                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                
                HeaderTableName = objMaestra.GetHeaderTableName(BookName);
                string tblClientes = objMaestra.GetHeaderTableName("eSupplier");
               
                var SQLCall = new System.Text.StringBuilder();
                // The TRUNCATE leads the batch, so the book is emptied and refilled each time the
                // batch runs.
                SQLCall.AppendLine(String.Format("TRUNCATE TABLE {0}", HeaderTableName));
                string where = string.Empty;

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Client rows are taken from LN69 RFCs present in ECLIENT. Dates keep their
                    // first ten characters and are parsed as style 103, day/month/year, and empty
                    // dates become NULL.
                    if (tipo == 2 || tipo == 0)
                    {
                        where = @"WHERE ORIGEN='Clientes'";

                        SQLCall.AppendFormat("INSERT INTO {0}(RFC,RAZONSOCIAL,TIPO,PERSONA,FECHAINICIAL,FECHAPUBLICACION,ISARTICULO69,ESTATUSINVESTIGACION,ORIGEN)", HeaderTableName);
                        SQLCall.AppendLine("SELECT RFC, NOMBRE,TIPO, PERSONA,");
                        SQLCall.AppendLine("CASE WHEN LEN(ISNULL(FECHAINI,''))<1 THEN NULL ELSE CONVERT(DATE,SUBSTRING(FECHAINI,0,11),103)END, ");
                        SQLCall.AppendLine("CASE WHEN LEN(ISNULL(FECHAPUB,''))<1 THEN NULL ELSE CONVERT(DATE,SUBSTRING(FECHAPUB,0,11),103)END,");
                        SQLCall.AppendLine("1,'', 'Clientes' ");
                        SQLCall.AppendLine("FROM LN69 AS LN WHERE RFC IN (SELECT RFC FROM ECLIENT WHERE NUM_DOC > 0);");
                    }
                    // For tipo 0 the second branch clears where, so the final SELECT returns both
                    // origins. For tipo 1 only Proveedores rows are returned.
                    if (tipo == 1 || tipo == 0)
                    {
                        if (String.IsNullOrEmpty(where))
                        {
                            where = @"WHERE ORIGEN='Proveedores'";
                        }
                        else
                        {
                            where = "";
                        }

                        SQLCall.AppendFormat("INSERT INTO {0}(RFC,RAZONSOCIAL,TIPO,PERSONA,FECHAINICIAL,FECHAPUBLICACION,ISARTICULO69,ESTATUSINVESTIGACION,ORIGEN)", HeaderTableName);
                        SQLCall.AppendLine("SELECT RFC, NOMBRE,TIPO, PERSONA, ");
                        SQLCall.AppendLine("CASE WHEN LEN(ISNULL(FECHAINI,''))<1 THEN NULL ELSE CONVERT(DATE,SUBSTRING(FECHAINI,0,11),103)END, ");
                        SQLCall.AppendLine("CASE WHEN LEN(ISNULL(FECHAPUB,''))<1 THEN NULL ELSE CONVERT(DATE,SUBSTRING(FECHAPUB,0,11),103)END,");
                        SQLCall.AppendLine("1,'', 'Proveedores' ");
                        // Supplier rows are taken from LN69 RFCs present in the eSupplier book
                        // table resolved above.
                        SQLCall.AppendFormat("FROM LN69 AS LN WHERE RFC IN (SELECT RFC FROM {0} WHERE NUM_DOC > 0);", tblClientes);
                    }
                    SQLCall.AppendLine("DECLARE @NUM_DOC NUMERIC;");
                    // Numbering starts one below the current FOL_ACT. For example, if FOL_ACT is
                    // 101, @NUM_DOC starts at 100.
                    SQLCall.AppendLine("SET @NUM_DOC = ((SELECT TOP 1 FOL_ACT FROM DBCONF_BLOQ WHERE DES_BLOQ='RFCARTICULO69' AND ESTATUS='A' )-1);");
                    // The variable-and-column assignment numbers each row with a null NUM_DOC in
                    // turn, which includes the new rows, since the INSERT column lists leave out
                    // NUM_DOC. MAXDOP 1 keeps this running on a single thread. Continuing the
                    // example, three rows get 101, 102 and 103.
                    SQLCall.AppendFormat("UPDATE {0} SET @NUM_DOC = NUM_DOC= @NUM_DOC + 1 WHERE NUM_DOC IS NULL  OPTION(MAXDOP 1);", HeaderTableName);
                    // Moves the folio counter past the last number used, so after 103 it becomes
                    // 104.
                    SQLCall.AppendFormat("UPDATE DBCONF_BLOQ SET FOL_ACT=@NUM_DOC+1 WHERE DES_BLOQ='{0}';", HeaderTableName);
                    SQLCall.AppendFormat("SELECT * FROM {0} {1}", HeaderTableName, where);

                    DataTable dtboletinados = SqlHelper.ExecuteDatatable(SQLCall.ToString(), this.ConnectionString);
                    
                    // An empty rebuild returns null, not an empty table.
                    if (dtboletinados != null && dtboletinados.Rows.Count > 0) // hay boletinados
                        return dtboletinados;

                }

                return null;
            }
            catch (Exception ex) { throw new Exception(String.Format("GetBoletinados: {0}", ex.Message)); }
        }

        public DataTable GetBoletinadosRFC(string RFCs)
        {
            try
            {
                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };

                HeaderTableName = objMaestra.GetHeaderTableName(BookName);

                if (!String.IsNullOrEmpty(HeaderTableName))
                {

                    // Returns LN69 rows for the given RFCs. ID falls back to 0 when the RFC is not
                    // in the book, and Origen is always Clientes. Dates come back as stored in
                    // LN69, and an RFC with several book rows appears once per row.
                    String sql = String.Format(
                        "select isnull({0}.NUM_DOC,0) as ID, ln.RFC,ln.Nombre as RazonSocial, ln.Tipo,'' as [Message], ln.Persona, ln.FechaIni as FechaInicial, ln.FechaPub as FechaPublicacion, 1 as IsArticulo69, '' as EstatusInvestigacion, 'Clientes' as Origen from ln69 as ln left join {0} on {0}.rfc = ln.rfc where ln.rfc in ({1})", HeaderTableName, QuoteSqlList(RFCs));

                    DataTable dtboletinados = SqlHelper.ExecuteDatatable(sql, this.ConnectionString);

                    if (dtboletinados != null && dtboletinados.Rows.Count > 0) // hay boletinados
                        return dtboletinados;

                }

                return null;
            }
            catch (Exception ex) { throw new Exception(String.Format("GetBoletinadosRFC: {0}", ex.Message)); }
        }

        public bool isVerifiedToday()
        {
            try
            {
                CLS_MAESTRA objMaestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                //checa que exista la tabla
                string sql = String.Format("IF (EXISTS (SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES  WHERE TABLE_NAME = 'ln69')) SELECT top 1 FHA_ALTA from ln69 ELSE SELECT ''");
                //obtiene la fecha del ultimo dia de actualizacion
                object fechaObj = SqlHelper.ExecuteScalar(sql, this.ConnectionString);
                // A missing ln69 table produces an empty string, and an empty table returns no
                // value; both lead to false.
                if (fechaObj != null && !String.IsNullOrEmpty(fechaObj.ToString()))
                {
                    DateTime fechaLN = Convert.ToDateTime(fechaObj);
                    // TOP 1 has no ORDER BY, so one stored FHA_ALTA is read and its day is
                    // compared with today's. Only a difference of zero whole days returns true.
                    int difdays = (DateTime.Today - fechaLN).Days;
                    if (difdays == 0) //actualizada hoy
                        return true;
                    else
                        return false;
                }
                else
                {
                    //le atoja false para q entre a primera de actualizar
                    return false;
                }
            }
            catch (Exception ex) { throw new Exception(String.Format("isVerifiedToday: {0}", ex.Message)); }
        }
    }
}
