/*
 * Reads and writes the rows of the Article 69-B RFC book and builds the SQL Server batches that
 * report on it. Most methods first resolve a book name to its header table through CLS_MAESTRA.
 * When that name comes back empty they return an empty table, null or a sentinel number; otherwise
 * they compose T-SQL text and run it through SqlHelper on ConnectionString or on a branch
 * connection the caller passes. Caller strings are escaped or reformatted by the private quoting
 * helpers before they are spliced into that text. Rows are soft-deleted by negating NUM_DOC, and
 * most reads keep only NUM_DOC > 0.
 */
using System;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System.Text;
using System.Collections.Generic;
using System.Collections;
using System.Globalization;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69
{
    /// <summary>
    /// DAL class for the Article 69-B RFC book
    /// </summary>
    public class CLS_Articulo69BDAL
    {
        #region Constants
        /// <summary>
        /// Book name - table name
        /// </summary>
        public const string BookName = "RFCArticulo69B"; //5.2.3.12 Antes (RFCArticulo69)
        /// <summary>
        /// BookName2 holds the same text as BookName, so the article choice in
        /// GetRelatedInvoicesCallBack resolves the same book on either branch. Insert, Update,
        /// Delete and the list methods use only BookName, so changing BookName alone changes the
        /// table those methods touch.
        /// </summary>
        public const string BookName2 = "RFCArticulo69B"; //5.2.3.12
        /// <summary>
        /// Book whose header table is the second invoice source in GetRelatedInvoicesCallBack. Its
        /// resolved name is spliced unquoted into steps 3 and 5 of that batch.
        /// </summary>
        public const string BookNamegMaestra = "gMaestra";

        #endregion

        #region Parameters
        /// <summary>
        /// Connection string to database
        /// </summary>
        public string ConnectionString { get; set; } //5.1.0.20

        #endregion

        #region Local Variables
        /// <summary>
        /// Header table of the book most recently resolved by an instance method. Every method that
        /// reads it assigns it first, but the field is shared by all methods of the instance, so
        /// two calls running at once on one instance overwrite each other's value.
        /// </summary>
        private string HeaderTableName = string.Empty;  //5.1.0.11
        /// <summary>
        /// Assigned only by GetRelatedInvoicesCallBack, just before it builds its batch. No other
        /// method reads it.
        /// </summary>
        private string HeaderTableNamegMaestra = string.Empty;
        #endregion

        /// <summary>
        /// Constructor
        /// </summary>
        public CLS_Articulo69BDAL()
        {
            // When the system connection string is empty, ConnectionString stays null. The caller
            // must then set it before calling any method that runs SQL on it.
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString)) 
            {
                ConnectionString = CONFIG.SystemConnectionString;
            }
        }

        /// <summary>
        /// Escapes a value that is written inside single quotes in a SQL statement
        /// </summary>
        private static string EscapeSqlValue(string value)
        {
            // Doubling each single quote keeps the value inside one T-SQL literal, so O'Hara
            // becomes O''Hara. A null value returns null, which string.Format writes as an empty
            // string.
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Writes a value as a quoted SQL literal, accepting values that already come quoted
        /// </summary>
        private static string QuoteSqlValue(string value)
        {
            // A null value is treated as the empty string, so QuoteSqlValue(null) yields two
            // quotes with nothing between them. Surrounding spaces are dropped before the quote
            // check.
            string text = (value ?? string.Empty).Trim();
            // A value that already arrives wrapped in quotes has them removed and its doubled
            // quotes undone first. That way 'ABC' and ABC both end as 'ABC' rather than '''ABC'''.
            // A single quote character alone is shorter than two and is escaped as data.
            if (text.Length >= 2 && text.StartsWith("'") && text.EndsWith("'"))
                text = text.Substring(1, text.Length - 2).Replace("''", "'");
            return "'" + EscapeSqlValue(text) + "'";
        }

        /// <summary>
        /// Writes a comma separated list of values as quoted SQL literals
        /// </summary>
        private static string QuoteSqlList(string list)
        {
            List<string> items = new List<string>();
            // Each comma-separated piece is trimmed and quoted on its own, so A, 'B' becomes
            // 'A','B'. A null or empty list splits into one empty item and yields '', which keeps
            // an IN clause well formed while matching only empty values.
            foreach (string item in (list ?? string.Empty).Split(','))
                items.Add(QuoteSqlValue(item));
            return string.Join(",", items);
        }

        /// <summary>
        /// Writes a comma separated list of numeric ids for a SQL IN clause
        /// </summary>
        private static string FormatIdList(string list)
        {
            List<string> items = new List<string>();
            // Each piece must parse as an invariant-culture Int32 after trimming, so " 7, 12"
            // becomes 7,12. An empty, non-numeric or out-of-range piece throws FormatException or
            // OverflowException before any SQL runs. A null or empty list therefore throws too,
            // because its single empty item does not parse.
            foreach (string item in (list ?? string.Empty).Split(','))
                items.Add(int.Parse(item.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture));
            return string.Join(",", items);
        }

        /// <summary>
        /// Writes a column name as a delimited SQL identifier
        /// </summary>
        private static string QuoteSqlIdentifier(string name)
        {
            // Closing brackets are doubled so the name stays one delimited identifier: Fecha]X
            // becomes [Fecha]]X]. A null name yields [], an empty identifier that SQL Server
            // rejects when the batch runs.
            return "[" + (name ?? string.Empty).Replace("]", "]]") + "]";
        }

        #region eBOOK Methods

        /// <summary>
        /// Gets suppliers
        /// </summary>
        /// <returns>Supplier collection</returns>
        public List<CLS_SupplierInfo> GetSuppliers() //5.2.3.9 
        {
            try
            {
                // Unlike the other methods, this one does not pass ConnectionString to the DAL it
                // creates.
                return new CLS_SupplierDAL().GetAll(); //5.1.0.20
            }
            catch (Exception e)
            {
                // The new exception keeps only the inner message with a prefix. The original type
                // and stack trace are lost, and the same holds for every rewrapping catch block in
                // this class.
                throw new Exception(string.Format("CLS_Articulo69DAL.GetSuppliers: {0}", e.Message));
            }
        }

        #endregion

        /// <summary>
        /// Gets all the related invoices
        /// </summary>
        /// <returns>Datatable</returns>
        public DataTable GetRelatedInvoices()
        {
            try
            {
                // An empty RFC asks the Article 69 script builder for every RFC. The value 900 is
                // passed to SqlHelper.ExecuteDatatable along with the text; the RFC overload below
                // omits that argument.
                return SqlHelper.ExecuteDatatable(GetRelatedinvoicesScript(""), ConnectionString, 900); //1.7.0.1 #141
            }
            catch(Exception e)
            {
                throw new Exception(string.Format("CLS_Articulo69BDAL.GetRelatedInvoices: {0}", e.Message));
            }
        }

        /// <summary>
        /// Gets all the related invoices by rfc
        /// </summary>
        /// <param name="RFC">RFC</param>
        /// <returns>Datatable</returns>
        public DataTable GetRelatedInvoicesByRFC(string RFC)
        {
            try
            {
                // Runs the same script as GetRelatedInvoices, narrowed by the given RFC, without
                // the extra numeric argument.
                return SqlHelper.ExecuteDatatable(GetRelatedinvoicesScript(RFC), ConnectionString); //5.2.3.12
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("CLS_Articulo69BDAL.GetRelatedInvoicesByRFC: {0}", e.Message));
            }
        }

        /// <summary>
        /// Gets the script of the related invoices by rfc
        /// </summary>
        /// <param name="RFC">RFC</param>
        /// <returns>Script</returns>
        public string GetRelatedinvoicesScript(string RFC)//5.2.3.12
        {
            #region Book Names [5.1.0.11
            string BookTable = "Articulo69B";
            #endregion

            #region Get Headers
            if (string.IsNullOrEmpty(BookTable)) //5.1.0.11
                throw new Exception(string.Format("No encontré la tabla del book [{0}]", BookTable));
            #endregion
            // The Article 69 DAL, given this instance's connection, builds the script. Replacing
            // every Articulo69 substring with Articulo69B then points its table and column names
            // at this book. The replace works on plain text, so any alias, column or literal that
            // contains Articulo69 is rewritten as well.
            return new CLS_Articulo69DAL() { ConnectionString = ConnectionString }.GetRelatedinvoicesScript(RFC).ToString().Replace("Articulo69", BookTable); //5.2.3.12
        }

        /// <summary>
        /// Gets all the related invoices by article and origin
        /// </summary>
        /// <param name="CurrentArticle">CurrentArticle</param>
        /// <param name="Origin">Origin</param>
        /// <param name="JustNew">JustNew</param>
        /// <returns>Datatable</returns>
        public DataTable GetRelatedInvoicesCallBack(int CurrentArticle, int Origin, bool JustNew = false)
        {
            string Query = string.Empty;
            string whereOrigen = string.Empty;
            string whereRFC = string.Empty;
            string whereFecha = string.Empty;
            string whereNewRFCs = string.Empty;
            try
            {
                
                StringBuilder sb = new StringBuilder();
                // The gMaestra header table name is resolved first, because steps 3 and 5 splice
                // it unquoted into their joins. If it comes back empty, those joins have no table
                // name and the batch fails to parse; the catch block then rewraps that error.
                CLS_MAESTRA header = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                HeaderTableNamegMaestra = header.GetHeaderTableName(BookNamegMaestra);

                #region Book Names [5.1.0.11
                // Either branch resolves RFCArticulo69B, because BookName and BookName2 hold the
                // same value.
                string BookTable = header.GetHeaderTableName(CurrentArticle == (int)eArticulo69.Articulo69 ? BookName : BookName2); //5.2.3.12
                #endregion

                string DATE = string.Empty;
                sb.AppendLine("");

                #region Paso 1.Poner en tablas temporales a todos los rfcs encotrados en el artículo 69
                // The batch runs as one text. Steps 1 to 3 fill temp tables that the later steps
                // read, step 7 is the only statement that returns rows, and step 8 drops every
                // temp table so the session does not keep them.
                sb.AppendLine("--Paso 1.Poner en tablas temporales a todos los rfcs encotrados en el artículo 69");

                // OriginType maps 0 to All, 1 to Suppliers and 2 to Clients. Any other Origin
                // matches no case, so #tmpRFC is never created, step 2 fails on a missing object,
                // and the error is rewrapped by the catch block.
                switch ((OriginType)Origin)
                {
                    case OriginType.All:
                        sb.AppendLine("select distinct rfc, FechaListaSAT, FechaActualizacionLista, FechaValidacionRFC into #tmpRFC from RFCArticulo69B where num_doc>0 and Origen in('Proveedores','Clientes')");
                        break;
                    case OriginType.Suppliers:
                        sb.AppendLine("select distinct rfc, FechaListaSAT, FechaActualizacionLista, FechaValidacionRFC into #tmpRFC from RFCArticulo69B where num_doc>0 and Origen = 'Proveedores'");
                        break;
                    case OriginType.Clients:
                        sb.AppendLine("select distinct rfc, FechaListaSAT, FechaActualizacionLista, FechaValidacionRFC into #tmpRFC from RFCArticulo69B where num_doc>0 and Origen = 'Clientes'");
                        break;
                }
                // This condition is appended to the step 1 SELECT written by the switch. It keeps
                // only rows whose FHA_ALTA falls on the server's current date, and the trailing
                // semicolon ends that statement.
                if (JustNew)
                {
                    sb.AppendLine(" AND CAST(FHA_ALTA AS DATE)= CAST(GETDATE() AS DATE);");
                }
                #endregion

                #region Paso 2.Poner en una tabla temporal los num_docs de las facturas de auditanet relacionadas a los rfcs encontrados
                sb.AppendLine("--Paso 2.Poner en una tabla temporal los num_docs de las facturas de auditanet relacionadas a los rfcs encontrados");

                // Supplier invoices in gMaestraSAT are matched on the issuer RFC and client
                // invoices on the receiver RFC, so each listed RFC is linked from the side that
                // matches its origin.
                sb.AppendLine("select r.RFC, r.FechaListaSAT, r.FechaActualizacionLista, r.FechaValidacionRFC, GMS.NUM_DOC into #fact_auditanet from #tmpRFC r inner join gMaestraSAT GMS on r.RFC = GMS.RFCEmisorSAT where GMS.NUM_DOC>0 and GMS.OrigenSAT='Proveedores'");

                // This INSERT targets the table that the SELECT INTO above created, so both column
                // lists must keep the same order and types.
                sb.AppendLine("insert into #fact_auditanet select r.RFC, r.FechaListaSAT, r.FechaActualizacionLista, r.FechaValidacionRFC, GMS.NUM_DOC from #tmpRFC r inner join gMaestraSAT GMS on r.RFC = GMS.RFCReceptorSAT where GMS.NUM_DOC>0 and GMS.OrigenSAT='Clientes'");

                #endregion

                #region Paso 3.Poner en una tabla temporal los num_docs de las facturas de guardata relacionadas a los rfcs encontrados
                sb.AppendLine("--Paso 3.Poner en una tabla temporal los num_docs de las facturas de guardata relacionadas a los rfcs encontrados");
                // The same two-sided match is repeated against the gMaestra header table, whose
                // columns carry no SAT suffix.
                sb.AppendLine("select r.RFC, r.FechaListaSAT, r.FechaActualizacionLista, r.FechaValidacionRFC, GM.NUM_DOC into #fact_guardata from #tmpRFC r inner join " + HeaderTableNamegMaestra + " GM on r.RFC = GM.RFCEmisor where GM.NUM_DOC>0 and GM.Origen='Proveedores'");
                sb.AppendLine("insert into #fact_guardata select r.RFC, r.FechaListaSAT, r.FechaActualizacionLista, r.FechaValidacionRFC, GM.NUM_DOC from #tmpRFC r inner join " + HeaderTableNamegMaestra + " GM on r.RFC = GM.RFCReceptor where GM.NUM_DOC>0 and GM.Origen='Clientes'");
                #endregion

                #region Paso 4.Guardar en una tabla temporal todos los datos de las facturas encontradas en auditanet
                sb.AppendLine("--Paso 4.Guardar en una tabla temporal todos los datos de las facturas encontradas en auditanet");
                // The two bit columns mark which source a row came from. Steps 4 and 5 must
                // produce the same columns in the same order, because step 6 copies rows with g.*.
                sb.AppendLine("select cast((1) as bit) as IsAuditaNet, cast((0) as bit) as IsGuardata, GMS.NUM_DOC, SerieSAT, FolioSAT, FechaFacturacionSAT, FechaTimbradoSAT, fa.RFC, RazonSocialEmisorSAT,UUIDSAT,DescuentoSAT,");
                // Totals are converted to MXN and signed. An ingreso in MXN, or with a null or
                // zero rate, keeps TotalSAT; a foreign one is multiplied by the rate. Every other
                // voucher type is negated the same way: an egreso of 100 USD at rate 17.5 gives
                // -1750.
                sb.AppendLine("case when TipoComprobanteSAT = 'ingreso' then case when MonedaSAT = 'MXN' or isnull(TipoCambioSAT,0)= 0 then TotalSAT else TotalSAT* TipoCambioSAT end" +
                              "  else case when MonedaSAT = 'MXN'or isnull(TipoCambioSAT,0)= 0 then TotalSAT *-1 else TotalSAT* TipoCambioSAT *-1 end end as TotalSAT,");
                sb.AppendLine("MonedaSAT,VersionSAT,FormaDePagoSAT,MetodoDePagoSAT, cast((0) as bit) as Marcar,OrigenSAT AS Origen,cast(GMS.CanceladoSAT as bit) Cancelado");
                sb.AppendLine("into #auditanet");
                sb.AppendLine("from #fact_auditanet fa inner join gMaestraSAT GMS on fa.NUM_DOC = GMS.NUM_DOC");
                #endregion

                #region Paso 5.Guardar en una tabla temporal todos los datos de las facturas encontradas en guardata
                sb.AppendLine("--Paso 5.Guardar en una tabla temporal todos los datos de las facturas encontradas en guardata");
                // Guardata columns are aliased to the SAT names so that #guardata lines up with
                // #auditanet column by column.
                sb.AppendLine("select cast((0) as bit) as IsAuditaNet, cast((1) as bit) as IsGuardata, GM.NUM_DOC, Serie as SerieSAT, Folio as FolioSAT, FechaFacturacion as FechaFacturacionSAT, FechaTimbrado as FechaTimbradoSAT, fg.RFC, RazonSocialReceptor as RazonSocialReceptorSAT,UUID as UUIDSAT, Descuento as DescuentoSAT,");
                sb.AppendLine("case when TipoComprobante = 'ingreso' then case when Moneda = 'MXN' or isnull(TipoCambio,0)= 0 then Total else Total* TipoCambio end" +
                              "  else case when Moneda = 'MXN'or isnull(TipoCambio,0)= 0 then Total *-1 else Total* TipoCambio *-1 end end as TotalSAT,");
                // These four columns keep their unsuffixed names. The step 6 insert matches
                // columns by position, not by name, so only their order has to agree with
                // #auditanet.
                sb.AppendLine("Moneda, Version, FormaDePago, MetodoDePago, cast((0) as bit) as Marcar, GM.Origen AS Origen,cast(GM.Cancelado as bit) Cancelado");
                sb.AppendLine("into #guardata");
                sb.AppendLine("from #fact_guardata fg inner join " + HeaderTableNamegMaestra + " GM on fg.num_doc = GM.num_doc");
                #endregion

                #region Paso 6.Agregar a la tabla temporal de auditanet, los datos de las facturas que se encuentran solo en guardata
                sb.AppendLine("--Paso 6.Agregar a la tabla temporal de auditanet, los datos de las facturas que se encuentran solo en guardata");
                // The anti-join on UUIDSAT adds only guardata invoices whose UUID is not already
                // in #auditanet. An invoice found in both sources therefore appears once, as its
                // auditanet row. A null UUID never compares equal, so guardata rows with a null
                // UUID are always added.
                sb.AppendLine("insert into #auditanet select g.* from #guardata g left outer join #auditanet a  on g.UUIDSAT = a.UUIDSAT where a.UUIDSAT is null");
                #endregion

                #region Paso 7.Obtener todos los datos de la tabla temporal #auditanet
                sb.AppendLine("--Paso 7.Obtener todos los datos de la tabla temporal #auditanet");
                // This is the only statement in the batch that returns rows, so its result is the
                // data the method returns.
                sb.AppendLine("select *from #auditanet\t--2057835");
                #endregion

                #region Paso 8.Eliminar las tablas temporales
                sb.AppendLine("--Paso 8.Eliminar las tablas temporales");
                // Each drop needs its table to exist. A failure in an earlier step stops the batch
                // before these drops run.
                sb.AppendLine("drop table #tmpRFC");
                sb.AppendLine("drop table #fact_auditanet");
                sb.AppendLine("drop table #fact_guardata");
                sb.AppendLine("drop table #auditanet");
                sb.AppendLine("drop table #guardata");               
                #endregion

                return SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString, 999); //999 para sentencias muy largas;
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("CLS_Articulo69DAL.GetRelatedInvoices: {0}", e.Message));
            }
        }

        /// <summary>
        /// Gets an entity
        /// </summary>
        /// <param name="row">DataRow</param>
        /// <returns>Entity</returns>
        public CLS_Articulo69BInfo GetEntityObject(DataRow row)
        {
            // Each listed column must exist in the row's table, or the indexer throws. DBNull
            // values leave the entity's defaults in place; any other value is converted field by
            // field.
            CLS_Articulo69BInfo Info = new CLS_Articulo69BInfo(); //5.1.0.20 Articulo69BInfo ruta cambia
            try
            {
                if (row["NUM_DOC"] != System.DBNull.Value) Info.Id = Convert.ToInt32(row["NUM_DOC"]);
                if (row["RFC"] != System.DBNull.Value) Info.RFC = row["RFC"].ToString();
                if (row["RazonSocial"] != System.DBNull.Value) Info.RazonSocial = row["RazonSocial"].ToString();
                // The value is unboxed straight to bool, so the column must hold a Boolean. An
                // integer 0 or 1 throws InvalidCastException here.
                if (row["IsArticulo69"] != System.DBNull.Value) Info.IsArticulo69 = (bool)row["IsArticulo69"];
                if (row["Tipo"] != System.DBNull.Value) Info.Tipo = row["Tipo"].ToString();
                if (row["InfoSATPresunto"] != System.DBNull.Value) Info.InfoSATPresunto = row["InfoSATPresunto"].ToString();
                if (row["InfoDOFPresunto"] != System.DBNull.Value) Info.InfoDOFPresunto = row["InfoDOFPresunto"].ToString();
                if (row["InfoDesvirtuaron"] != System.DBNull.Value) Info.InfoDesvirtuaron = row["InfoDesvirtuaron"].ToString();
                if (row["InfoDefinitivo"] != System.DBNull.Value) Info.InfoDefinitivo = row["InfoDefinitivo"].ToString();

                //date
                if (row["FechaSATPresunto"] != System.DBNull.Value)
                {
                    // A non-null value whose text is empty maps to DateTime.MinValue. Any other
                    // value goes through Convert.ToDateTime, which parses string columns under the
                    // current culture. The same rule repeats for the five date fields below.
                    if (!string.IsNullOrEmpty(row["FechaSATPresunto"].ToString()))
                        Info.FechaSATPresunto = Convert.ToDateTime(row["FechaSATPresunto"]);
                    else
                        Info.FechaSATPresunto = DateTime.MinValue;
                }
                if (row["FechaDOFPresunto"] != System.DBNull.Value)
                {
                    if (!string.IsNullOrEmpty(row["FechaDOFPresunto"].ToString()))
                        Info.FechaDOFPresunto = Convert.ToDateTime(row["FechaDOFPresunto"]);
                    else
                        Info.FechaDOFPresunto = DateTime.MinValue;
                }
                if (row["FechaSATDesvirtuaron"] != System.DBNull.Value)
                {
                    if (!string.IsNullOrEmpty(row["FechaSATDesvirtuaron"].ToString()))
                        Info.FechaSATDesvirtuaron = Convert.ToDateTime(row["FechaSATDesvirtuaron"]);
                    else
                        Info.FechaSATDesvirtuaron = DateTime.MinValue;
                }
                if (row["FechaDOFDesvirtuaron"] != System.DBNull.Value)
                {
                    if (!string.IsNullOrEmpty(row["FechaDOFDesvirtuaron"].ToString()))
                        Info.FechaDOFDesvirtuaron = Convert.ToDateTime(row["FechaDOFDesvirtuaron"]);
                    else
                        Info.FechaDOFDesvirtuaron = DateTime.MinValue;
                }
                if (row["FechaSATDefinitivo"] != System.DBNull.Value)
                {
                    if (!string.IsNullOrEmpty(row["FechaSATDefinitivo"].ToString()))
                        Info.FechaSATDefinitivo = Convert.ToDateTime(row["FechaSATDefinitivo"]);
                    else
                        Info.FechaSATDefinitivo = DateTime.MinValue;
                }
                if (row["FechaDOFDefinitivo"] != System.DBNull.Value)
                {
                    if (!string.IsNullOrEmpty(row["FechaDOFDefinitivo"].ToString()))
                        Info.FechaDOFDefinitivo = Convert.ToDateTime(row["FechaDOFDefinitivo"]);
                    else
                        Info.FechaDOFDefinitivo = DateTime.MinValue;
                }
                //string
                if (row["EstatusInvestigacion"] != System.DBNull.Value) Info.EstatusInvestigacion = row["EstatusInvestigacion"].ToString();
                if(row["Origen"] != System.DBNull.Value) Info.Origen = row["Origen"].ToString();
                return Info;
            }
            catch (Exception ex)
            {
                // Only the message survives. A missing column or a failed cast therefore surfaces
                // as a plain Exception.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Gets an entity
        /// </summary>
        /// <param name="id">Entity Id</param>
        /// <returns>Entity</returns>
        public CLS_Articulo69BInfo GetEntityObject(int id) //5.2.3.12
        {
            try
            {
                CLS_Articulo69BInfo infoArticulo = new CLS_Articulo69BInfo();
                // This local shadows the class constant of the same name and holds the same value.
                const string BookName = "RFCArticulo69B";
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                string HeaderTable = maestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTable))
                {
                    // The id is an int, so formatting it into the text cannot introduce quotes.
                    // The num_doc > 0 filter means a soft-deleted id, stored as its negative,
                    // finds no row and the method returns null.
                    DataTable TableArticulo69B = SqlHelper.ExecuteDatatable(string.Format("select * from {0} where (num_doc >0) and (num_doc ={1})", HeaderTable, id), ConnectionString);
                    if (TableArticulo69B != null && TableArticulo69B.Rows.Count > 0)
                    {
                        // Only the first matching row is mapped to an entity.
                        return GetEntityObject(TableArticulo69B.Rows[0]);
                    }
                    else
                        return null;
                }
                else
                    return null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Inserts a new entity
        /// </summary>
        /// <param name="Articulo69Info">Entity</param>
        /// <returns>Id inserted</returns>
        public int Insert(CLS_Articulo69BInfo Articulo69Info)
        {
            try
            {
                if (Articulo69Info != null)
                {
                    // Every value is passed as text. IsArticulo69 becomes 1 or 0, and the dates
                    // use their default ToString() output. RazonSocial.ToString() throws
                    // NullReferenceException when the name is null, and the catch block rewraps
                    // it.
                    List<CLS_FieldValues> list = new List<CLS_FieldValues>() //5.1.0.20
                    {
                    new CLS_FieldValues("RFC", Articulo69Info.RFC, ModEnums.FieldType.Text),
                    new CLS_FieldValues("RazonSocial", Articulo69Info.RazonSocial.ToString(), ModEnums.FieldType.Text),
                    new CLS_FieldValues("IsArticulo69", Convert.ToBoolean(Articulo69Info.IsArticulo69) ? "1": "0", ModEnums.FieldType.Verified),
                    new CLS_FieldValues("Tipo", Articulo69Info.Tipo, ModEnums.FieldType.Text),
                    new CLS_FieldValues("InfoSATPresunto", Articulo69Info.InfoSATPresunto, ModEnums.FieldType.Text),
                    new CLS_FieldValues("InfoDOFPresunto", Articulo69Info.InfoDOFPresunto, ModEnums.FieldType.Text),
                    new CLS_FieldValues("InfoDesvirtuaron", Articulo69Info.InfoDesvirtuaron, ModEnums.FieldType.Text),
                    new CLS_FieldValues("InfoDefinitivo", Articulo69Info.InfoDefinitivo, ModEnums.FieldType.Text),
                    new CLS_FieldValues("FechaSATPresunto", Articulo69Info.FechaSATPresunto.ToString(), ModEnums.FieldType.Date),
                    new CLS_FieldValues("FechaDOFPresunto", Articulo69Info.FechaDOFPresunto.ToString(), ModEnums.FieldType.Date),
                    new CLS_FieldValues("FechaSATDesvirtuaron", Articulo69Info.FechaSATDesvirtuaron.ToString(), ModEnums.FieldType.Date),
                    new CLS_FieldValues("FechaDOFDesvirtuaron", Articulo69Info.FechaDOFDesvirtuaron.ToString(), ModEnums.FieldType.Date),
                    new CLS_FieldValues("FechaSATDefinitivo", Articulo69Info.FechaSATDefinitivo.ToString(), ModEnums.FieldType.Date),
                    new CLS_FieldValues("FechaDOFDefinitivo", Articulo69Info.FechaDOFDefinitivo.ToString(), ModEnums.FieldType.Date),
                    new CLS_FieldValues("FechaListaSAT", Articulo69Info.FechaListaSAT.ToString(), ModEnums.FieldType.Date),
                    new CLS_FieldValues("FechaActualizacionLista", Articulo69Info.FechaActualizacionLista.ToString(), ModEnums.FieldType.Date),
                    new CLS_FieldValues("FechaValidacionRFC", Articulo69Info.FechaValidacionRFC.ToString(), ModEnums.FieldType.Date),
                    new CLS_FieldValues("EstatusInvestigacion", Articulo69Info.EstatusInvestigacion, ModEnums.FieldType.Text),
                    new CLS_FieldValues("Origen", Articulo69Info.Origen, ModEnums.FieldType.Text)
                    };

                    CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString }; //5.1.0.11

                    // The resolved table only gates the call: InsertinBook receives the book name,
                    // not HeaderTableName.
                    HeaderTableName = maestra.GetHeaderTableName(BookName); 
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        return Functions.InsertinBook(BookName, list, null, ConnectionString);
                    }
                }
                // Returns 0 when the entity is null or the book name does not resolve.
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Inserts a new entity
        /// </summary>
        /// <param name="nRow">DataRow</param>
        /// <returns>Id inserted</returns>
        public int Insert(DataRow nRow)
        {
            try
            {

                if (nRow != null)
                {
                    // Each column is read through ToString, so DBNull becomes an empty string.
                    // IsArticulo69 goes through Convert.ToBoolean, which throws on DBNull. The row
                    // must contain every named column, or the indexer throws.
                    List<CLS_FieldValues> list = new List<CLS_FieldValues>() //5.1.0.20
                    {
                    new CLS_FieldValues("RFC", nRow["RFC"].ToString(), ModEnums.FieldType.Text),
                    new CLS_FieldValues("RazonSocial", nRow["RazonSocial"].ToString(), ModEnums.FieldType.Text),
                    new CLS_FieldValues("IsArticulo69", Convert.ToBoolean(nRow["IsArticulo69"]) ? "1": "0", ModEnums.FieldType.Verified),
                    new CLS_FieldValues("Tipo", nRow["Tipo"].ToString(), ModEnums.FieldType.Text),
                    new CLS_FieldValues("InfoSATPresunto", nRow["InfoSATPresunto"].ToString(), ModEnums.FieldType.Text),
                    new CLS_FieldValues("InfoDOFPresunto", nRow["InfoDOFPresunto"].ToString(), ModEnums.FieldType.Text),
                    new CLS_FieldValues("InfoDesvirtuaron", nRow["InfoDesvirtuaron"].ToString(), ModEnums.FieldType.Text),
                    new CLS_FieldValues("InfoDefinitivo", nRow["InfoDefinitivo"].ToString(), ModEnums.FieldType.Text),
                    new CLS_FieldValues("FechaSATPresunto", nRow["FechaSATPresunto"].ToString(), ModEnums.FieldType.Date),
                    new CLS_FieldValues("FechaDOFPresunto", nRow["FechaDOFPresunto"].ToString(), ModEnums.FieldType.Date),
                    new CLS_FieldValues("FechaSATDesvirtuaron", nRow["FechaSATDesvirtuaron"].ToString(), ModEnums.FieldType.Date),
                    new CLS_FieldValues("FechaDOFDesvirtuaron", nRow["FechaDOFDesvirtuaron"].ToString(), ModEnums.FieldType.Date),
                    new CLS_FieldValues("FechaSATDefinitivo", nRow["FechaSATDefinitivo"].ToString(), ModEnums.FieldType.Date),
                    new CLS_FieldValues("FechaDOFDefinitivo", nRow["FechaDOFDefinitivo"].ToString(), ModEnums.FieldType.Date),
                    new CLS_FieldValues("FechaListaSAT", nRow["FechaListaSAT"].ToString(), ModEnums.FieldType.Date),
                    new CLS_FieldValues("FechaActualizacionLista", nRow["FechaActualizacionLista"].ToString(), ModEnums.FieldType.Date),
                    new CLS_FieldValues("FechaValidacionRFC", nRow["FechaValidacionRFC"].ToString(), ModEnums.FieldType.Date),
                    new CLS_FieldValues("EstatusInvestigacion", nRow["EstatusInvestigacion"].ToString(), ModEnums.FieldType.Text),
                    new CLS_FieldValues("Origen", nRow["Origen"].ToString(), ModEnums.FieldType.Text)
                    };

                    CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString }; //5.1.0.11

                    HeaderTableName = maestra.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        // As in the entity overload, the lookup only gates the insert, and
                        // InsertinBook works from BookName.
                        return Functions.InsertinBook(BookName, list, null, ConnectionString);
                    }
                }
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Update a record
        /// </summary>
        /// <param name="Articulo69Info">Entity</param>
        public int Update(CLS_Articulo69BInfo Articulo69Info)
        {
            try
            {
                if (Articulo69Info != null)
                {
                    // Uses the same field list as Insert. The record to change is the one whose id
                    // is Articulo69Info.Id.
                    List<CLS_FieldValues> list = new List<CLS_FieldValues>() //5.1.0.20
                    {
                        new CLS_FieldValues("RFC", Articulo69Info.RFC, ModEnums.FieldType.Text),
                        new CLS_FieldValues("RazonSocial", Articulo69Info.RazonSocial.ToString(), ModEnums.FieldType.Text),
                        new CLS_FieldValues("IsArticulo69", Convert.ToBoolean(Articulo69Info.IsArticulo69) ? "1": "0", ModEnums.FieldType.Verified),
                        new CLS_FieldValues("Tipo", Articulo69Info.Tipo, ModEnums.FieldType.Text),
                        new CLS_FieldValues("InfoSATPresunto", Articulo69Info.InfoSATPresunto, ModEnums.FieldType.Text),
                        new CLS_FieldValues("InfoDOFPresunto", Articulo69Info.InfoDOFPresunto, ModEnums.FieldType.Text),
                        new CLS_FieldValues("InfoDesvirtuaron", Articulo69Info.InfoDesvirtuaron, ModEnums.FieldType.Text),
                        new CLS_FieldValues("InfoDefinitivo", Articulo69Info.InfoDefinitivo, ModEnums.FieldType.Text),
                        new CLS_FieldValues("FechaSATPresunto", Articulo69Info.FechaSATPresunto.ToString(), ModEnums.FieldType.Date),
                        new CLS_FieldValues("FechaDOFPresunto", Articulo69Info.FechaDOFPresunto.ToString(), ModEnums.FieldType.Date),
                        new CLS_FieldValues("FechaSATDesvirtuaron", Articulo69Info.FechaSATDesvirtuaron.ToString(), ModEnums.FieldType.Date),
                        new CLS_FieldValues("FechaDOFDesvirtuaron", Articulo69Info.FechaDOFDesvirtuaron.ToString(), ModEnums.FieldType.Date),
                        new CLS_FieldValues("FechaSATDefinitivo", Articulo69Info.FechaSATDefinitivo.ToString(), ModEnums.FieldType.Date),
                        new CLS_FieldValues("FechaDOFDefinitivo", Articulo69Info.FechaDOFDefinitivo.ToString(), ModEnums.FieldType.Date),
                        new CLS_FieldValues("FechaListaSAT", Articulo69Info.FechaListaSAT.ToString(), ModEnums.FieldType.Date),
                        new CLS_FieldValues("FechaActualizacionLista", Articulo69Info.FechaActualizacionLista.ToString(), ModEnums.FieldType.Date),
                        new CLS_FieldValues("FechaValidacionRFC", Articulo69Info.FechaValidacionRFC.ToString(), ModEnums.FieldType.Date),
                        new CLS_FieldValues("EstatusInvestigacion", Articulo69Info.EstatusInvestigacion, ModEnums.FieldType.Text),
                        new CLS_FieldValues("Origen", Articulo69Info.Origen, ModEnums.FieldType.Text)
                    };

                    CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString }; //5.1.0.11

                    HeaderTableName = maestra.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        return Functions.UpdateinBook(BookName, list, null, Articulo69Info.Id, ConnectionString); 
                    }
                }
                // A null entity or an unresolved book returns int.MinValue, whereas Insert returns
                // 0 in the same cases.
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Updates a record
        /// </summary>
        /// <param name="nRow">DataRow</param>
        public int Update(DataRow nRow)
        {
            try
            {
                if (nRow != null)
                {
                    List<CLS_FieldValues> list = new List<CLS_FieldValues>() //5.1.0.20
                    {
                        new CLS_FieldValues("RFC", nRow["RFC"].ToString(), ModEnums.FieldType.Text),
                        new CLS_FieldValues("RazonSocial", nRow["RazonSocial"].ToString(), ModEnums.FieldType.Text),
                        new CLS_FieldValues("IsArticulo69", Convert.ToBoolean(nRow["IsArticulo69"]) ? "1": "0", ModEnums.FieldType.Verified),
                        new CLS_FieldValues("Tipo", nRow["Tipo"].ToString(), ModEnums.FieldType.Text),
                        new CLS_FieldValues("InfoSATPresunto", nRow["InfoSATPresunto"].ToString(), ModEnums.FieldType.Text),
                        new CLS_FieldValues("InfoDOFPresunto", nRow["InfoDOFPresunto"].ToString(), ModEnums.FieldType.Text),
                        new CLS_FieldValues("InfoDesvirtuaron", nRow["InfoDesvirtuaron"].ToString(), ModEnums.FieldType.Text),
                        new CLS_FieldValues("InfoDefinitivo", nRow["InfoDefinitivo"].ToString(), ModEnums.FieldType.Text),
                        new CLS_FieldValues("FechaSATPresunto", nRow["FechaSATPresunto"].ToString(), ModEnums.FieldType.Date),
                        new CLS_FieldValues("FechaDOFPresunto", nRow["FechaDOFPresunto"].ToString(), ModEnums.FieldType.Date),
                        new CLS_FieldValues("FechaSATDesvirtuaron", nRow["FechaSATDesvirtuaron"].ToString(), ModEnums.FieldType.Date),
                        new CLS_FieldValues("FechaDOFDesvirtuaron", nRow["FechaDOFDesvirtuaron"].ToString(), ModEnums.FieldType.Date),
                        new CLS_FieldValues("FechaSATDefinitivo", nRow["FechaSATDefinitivo"].ToString(), ModEnums.FieldType.Date),
                        new CLS_FieldValues("FechaDOFDefinitivo", nRow["FechaDOFDefinitivo"].ToString(), ModEnums.FieldType.Date),
                        new CLS_FieldValues("FechaListaSAT", nRow["FechaListaSAT"].ToString(), ModEnums.FieldType.Date),
                        new CLS_FieldValues("FechaActualizacionLista", nRow["FechaActualizacionLista"].ToString(), ModEnums.FieldType.Date),
                        new CLS_FieldValues("FechaValidacionRFC", nRow["FechaValidacionRFC"].ToString(), ModEnums.FieldType.Date),
                        new CLS_FieldValues("EstatusInvestigacion", nRow["EstatusInvestigacion"].ToString(), ModEnums.FieldType.Text),
                        new CLS_FieldValues("Origen", nRow["Origen"].ToString(), ModEnums.FieldType.Text)

                    };

                    CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString }; //5.1.0.11

                    HeaderTableName = maestra.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        // The id comes from an ID column, while GetEntityObject(DataRow) reads
                        // NUM_DOC. The row must therefore carry ID, as the list queries here
                        // provide by aliasing num_doc to ID.
                        return Functions.UpdateinBook(BookName, list, null, Convert.ToInt32(nRow["ID"]), ConnectionString);
                    }
                }
                // Returns int.MinValue for a null row or an unresolved book, as the entity
                // overload does.
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Deletes an entity
        /// </summary>
        /// <param name="id">Entity ID</param>
        public int Delete(int id)
        {
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString }; //5.1.0.11
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // A delete negates NUM_DOC, so the row stays but every num_doc > 0 filter
                    // hides it: id 15 becomes -15. SELECT @@ROWCOUNT makes the scalar 1 or 0.
                    // Calling the method with an already negative id matches the deleted row and
                    // negates it back to active.
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}; SELECT @@ROWCOUNT;", 
                        HeaderTableName, id), ConnectionString));
                }
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Gets the list of RFC's
        /// </summary>
        /// <returns>Collection</returns>
        public DataTable GetListaRFC()
        {
            DataTable importedRFCs = new DataTable();
            StringBuilder sb = new StringBuilder();
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                // Digitalizador_Articulo69 supplies the RFCs that have an attachment of
                // TipoArticulo 1. Only the main book's name is checked before the batch is built.
                string HeaderTableName2 = maestra.GetHeaderTableName("Digitalizador_Articulo69"); //5.1.0.20
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // #DocDi marks each RFC that has an attachment. The later left join turns a
                    // match into Adjuntos = 1 and no match into NULL.
                    sb.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    sb.AppendLine(string.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =1", HeaderTableName2));
                    sb.AppendLine("");
                    // The temp table holds the dates as nvarchar; the final SELECT casts them back
                    // to date.
                    sb.AppendLine("create table #Articulo69B (ID int, FHA_ALTA DATETIME,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),InfoSATpresunto nvarchar(2000),InfoDOFpresunto nvarchar(2000),InfoDesvirtuaron nvarchar(2000),InfoDefinitivo nvarchar(100),FechaSATpresunto nvarchar(100),FechaDOFpresunto nvarchar(100),FechaSATdesvirtuaron nvarchar(100),FechaDOFdesvirtuaron nvarchar(100),FechaSATdefinitivo nvarchar(100),FechaDOFdefinitivo nvarchar(100),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");
                    sb.AppendLine("");
                    sb.AppendLine("insert into #Articulo69B ");
                    sb.AppendLine("select A69B.num_doc, A69B.FHA_ALTA,A69B.rfc,A69B.RazonSocial,A69B.Tipo,A69B.InfoSATpresunto, A69B.InfoDOFpresunto, A69B.InfoDesvirtuaron, A69B.InfoDefinitivo, A69B.FechaSATpresunto, A69B.FechaDOFpresunto,");
                    sb.AppendLine("A69B.FechaSATdesvirtuaron,A69B.FechaDOFdesvirtuaron,A69B.FechaSATdefinitivo,A69B.FechaDOFdefinitivo,A69B.IsArticulo69,A69B.EstatusInvestigacion,A69B.Origen,0,Dc.Adjunto");
                    // This query reads the literal book name RFCArticulo69B, not the resolved
                    // header table.
                    sb.AppendLine("from " + BookName + " A69B");
                    // The collate clause puts both sides of the comparison under one named
                    // case-insensitive collation, so the book and the temp table can be joined
                    // even when their default collations differ.
                    sb.AppendLine("left outer join  #DocDi Dc on A69B.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC ");
                    sb.AppendLine("where num_doc > 0");
                    sb.AppendLine("");
                    sb.AppendLine("-- RFCs duplicados");
                    // For RFCs that appear on more than one row, #Duplicados keeps one entry per
                    // RFC and origin with the latest FHA_ALTA.
                    sb.AppendLine("select rfc, origen, max(FHA_ALTA) as FHA_ALTA into #Duplicados from #Articulo69B ");
                    sb.AppendLine("where rfc in (SELECT RFC FROM #Articulo69B GROUP BY RFC HAVING COUNT(RFC)>1) group by rfc, origen");
                    sb.AppendLine("");
                    sb.AppendLine(" -- Registros que salvaremos, la fecha de inicio mas reciente de la publicacion");
                    // #Salvados pairs each of those entries with one ID, taken by TOP 1 from the
                    // rows of that RFC, origin and latest date. No ORDER BY is given, so which ID
                    // wins among rows that tie on date is not fixed.
                    sb.AppendLine("select d.rfc, d.origen, d.FHA_ALTA, a.Id");
                    sb.AppendLine("into #Salvados");
                    sb.AppendLine("from #Duplicados d left outer join #Articulo69B a on (a.rfc = d.rfc and a.Origen = d.Origen and a.FHA_ALTA = a.FHA_ALTA and a.Id in (select top 1 x.id from #Articulo69B x where x.rfc = d.RFC and x.Origen = d.Origen and x.FHA_ALTA = d.FHA_ALTA))");
                    sb.AppendLine("order by d.RFC, d.Origen, d.FHA_ALTA");
                    sb.AppendLine("");
                    sb.AppendLine("-- Boramos los registros duplicados");
                    // Deletes every row of a repeated RFC whose ID is not in #Salvados, so an RFC
                    // keeps one row per origin. Example: RFC X with IDs 4 and 9 under Proveedores,
                    // where 9 is newer, keeps only 9.
                    sb.AppendLine("delete #Articulo69B");
                    sb.AppendLine("where RFC in (SELECT a.RFC FROM #Articulo69B a GROUP BY a.RFC HAVING COUNT(a.RFC)>1)");
                    sb.AppendLine("and ID not in (select s.Id from #Salvados s)");
                    sb.AppendLine("");
                    // The nvarchar dates are cast back to date. Text that cannot convert makes the
                    // whole batch fail, and the catch block rewraps the error.
                    sb.AppendLine("select ID, RFC, RazonSocial, Tipo, InfoSATpresunto, InfoDOFpresunto, InfoDesvirtuaron, InfoDefinitivo, cast((FechaSATpresunto) as date) as FechaSATpresunto, cast((FechaDOFpresunto) as date) as FechaDOFpresunto,");
                    sb.AppendLine("cast((FechaSATdesvirtuaron) as date) as FechaSATdesvirtuaron, cast((FechaDOFdesvirtuaron) as date) as FechaDOFdesvirtuaron, cast((FechaSATdefinitivo) as date) as FechaSATdefinitivo, cast((FechaDOFdefinitivo) as date) as FechaDOFdefinitivo, IsArticulo69, EstatusInvestigacion, Origen, Marcar, Adjuntos  from #Articulo69B ");
                    sb.AppendLine("order by ID, Origen");
                    sb.AppendLine("drop table #Articulo69B");
                    sb.AppendLine("drop table #DocDi");
                    sb.AppendLine("drop table #Duplicados");
                    sb.AppendLine("drop table #Salvados");
                    // When the book does not resolve, the method instead returns the empty
                    // DataTable created at the start, which has no columns.
                    return importedRFCs = SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);
                }
                return importedRFCs;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Gets the list of RFC's
        /// </summary>
        /// <returns>Collection</returns>
        public DataTable GetListaRFC2(bool JustNew = false)
        {
            DataTable importedRFCs = new DataTable();
            StringBuilder sb = new StringBuilder();
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                // Unlike GetListaRFC(), this variant reads the resolved header table rather than
                // the literal book name.
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                string HeaderTableName2 = maestra.GetHeaderTableName("Digitalizador_Articulo69"); //5.1.0.20
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    sb.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    sb.AppendLine(string.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =1", HeaderTableName2));
                    sb.AppendLine("create table #Articulo69B (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),InfoSATpresunto nvarchar(2000),InfoDOFpresunto nvarchar(2000),InfoDesvirtuaron nvarchar(2000),InfoDefinitivo nvarchar(2000),FechaSATpresunto nvarchar(100),FechaDOFpresunto nvarchar(100),FechaSATdesvirtuaron nvarchar(100),FechaDOFdesvirtuaron nvarchar(100),FechaSATdefinitivo nvarchar(100),FechaDOFdefinitivo nvarchar(100),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");
                    
                    //insert para obtener todos los RFCandidatos
                    sb.AppendLine("insert into #Articulo69B ");
                    sb.AppendLine("select A69B.num_doc,A69B.rfc,A69B.RazonSocial,A69B.Tipo,A69B.InfoSATpresunto, A69B.InfoDOFpresunto, A69B.InfoDesvirtuaron, A69B.InfoDefinitivo, A69B.FechaSATpresunto, A69B.FechaDOFpresunto,");
                    sb.AppendLine("A69B.FechaSATdesvirtuaron,A69B.FechaDOFdesvirtuaron,A69B.FechaSATdefinitivo,A69B.FechaDOFdefinitivo,A69B.IsArticulo69,A69B.EstatusInvestigacion,A69B.Origen,0,Dc.Adjunto");
                    sb.AppendLine(String.Format("from {0} A69B", HeaderTableName));
                    sb.AppendLine("left outer join  #DocDi Dc on A69B.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC ");
                    sb.AppendLine("where num_doc > 0");
                    // JustNew keeps only rows whose FHA_ALTA falls on the server's current date.
                    if (JustNew)
                    {
                        sb.AppendLine(" and CAST(A69B.FHA_ALTA AS DATE)= CAST(GETDATE() AS DATE) ");
                    }
                    sb.AppendLine("order by A69B.FHA_ALTA desc");


                    sb.AppendLine("select rfc, origen, count(rfc) as total into #rfcdup  from #Articulo69B");
                    sb.AppendLine("group by rfc, origen");
                    sb.AppendLine("having count(rfc) > 1");

                    //insert para obtener solo los RFCsUnicos
                    sb.AppendLine("select A69B.rfc, max(A69B.FechaSATpresunto) as fecha, MAX(A69B.ID) as ID into #RFCUNIQ from #Articulo69B A69B");
                    sb.AppendLine("left outer join  #rfcdup rd on A69B.RFC collate SQL_Latin1_General_CP1_CI_AS =rd.RFC");
                    sb.AppendLine("group by  A69B.rfc");
                    sb.AppendLine("order by A69B.rfc");

                    // #RFCUNIQ holds the highest ID for each RFC. The outer query keeps only the
                    // row whose ID equals that value, so each RFC yields one row, the one with the
                    // largest num_doc, whatever its origin. Example: RFC X with IDs 4 and 9
                    // returns row 9 only.
                    sb.AppendLine("select MAX(A69B.ID) as ID, A69B.RFC, A69B.RazonSocial, Tipo, A69B.InfoSATpresunto, A69B.InfoDOFpresunto, A69B.InfoDesvirtuaron, A69B.InfoDefinitivo,");
                    sb.AppendLine("A69B.FechaSATpresunto,A69B.FechaDOFpresunto,");
                    sb.AppendLine("A69B.FechaSATdesvirtuaron, A69B.FechaDOFdesvirtuaron,");
                    sb.AppendLine("A69B.FechaSATdefinitivo, A69B.FechaDOFdefinitivo, A69B.IsArticulo69, A69B.EstatusInvestigacion, A69B.Origen, A69B.Marcar, A69B.Adjuntos ");
                    sb.AppendLine("from #Articulo69B A69B");
                    sb.AppendLine("left outer join  #RFCUNIQ RU on A69B.RFC collate SQL_Latin1_General_CP1_CI_AS =RU.RFC ");
                    // Requiring A69B.ID = RU.ID drops every row the left join left unmatched. Two
                    // fixed RFC values are also excluded from the output.
                    sb.AppendLine("WHERE A69B.ID = RU.ID and A69B.RFC not in ('XAXX010101000', 'XEXX010101000')--cast ((A69B.FechaSATpresunto) as date) = RU.FECHA");
                    sb.AppendLine("GROUP BY A69B.RFC, A69B.RazonSocial, Tipo, A69B.InfoSATpresunto,  A69B.InfoDOFpresunto, A69B.InfoDesvirtuaron, A69B.InfoDefinitivo, A69B.FechaSATpresunto, A69B.FechaDOFpresunto, A69B.FechaSATdesvirtuaron,");
                    sb.AppendLine("A69B.FechaDOFdesvirtuaron, A69B.FechaSATdefinitivo, A69B.FechaDOFdefinitivo, A69B.IsArticulo69, A69B.EstatusInvestigacion, A69B.Origen, A69B.Marcar, A69B.Adjuntos ");
                    sb.AppendLine("order by MAX(A69B.ID), A69B.Origen");
                    sb.AppendLine("drop table #Articulo69B");
                    sb.AppendLine("drop table #DocDi");
                    sb.AppendLine("drop table #rfcdup");
                    sb.AppendLine("DROP TABLE #RFCUNIQ");
                    // The batch text is written to RFCUnicosB.txt through CLS_FileAccess before it
                    // runs.
                    CLS_FileAccess.WriteTextFile("RFCUnicosB.txt",sb.ToString());
                    return importedRFCs = SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);
                }
                return importedRFCs;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Gets the list of RFC's by date
        /// </summary>
        /// <param name="FHAINI">Start date</param>
        /// <param name="FHAFIN">End date</param>
        /// <param name="Campo">Field name</param>
        /// <param name="Origen">Source</param>
        /// <returns>Collection</returns>
        public DataTable GetListaRFC(string FHAINI, string FHAFIN, string Campo, string Origen)
        {
            DataTable importedRFCs = new DataTable();
            StringBuilder sb = new StringBuilder();
            string Campofecha = string.Empty;
            string OrigenFiltro = string.Empty;
            try
            {
                if (Campo == "Todos")
                {
                    Campofecha = " ";
                    if (Origen == "Todos")
                    {
                        OrigenFiltro = " ";
                    }
                    else
                    {
                        OrigenFiltro = string.Format(" and origen ='{0}'", EscapeSqlValue(Origen));
                    }
                }
                else
                {
                    // dateadd(dd, datediff(dd, 0, x), 0) drops the time part, so the range covers
                    // whole days at both ends: a range ending on day 5 includes all of day 5. The
                    // bounds are quoted as text, so SQL Server must be able to convert them under
                    // the session's date settings.
                    Campofecha = string.Format(" and dateadd(dd, datediff(dd, 0, {0}), 0) BETWEEN dateadd(dd, datediff(dd, 0, '{1}'), 0) and dateadd(dd, datediff(dd, 0, '{2}'), 0)", QuoteSqlIdentifier(Campo), EscapeSqlValue(FHAINI), EscapeSqlValue(FHAFIN));
                    if (Origen == "Todos")
                    {
                        OrigenFiltro = " ";
                    }
                    else
                    {
                        OrigenFiltro = string.Format(" and origen ='{0}'", EscapeSqlValue(Origen));
                    }
                }
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };

                HeaderTableName = maestra.GetHeaderTableName(BookName);
                string HeaderTableName2 = maestra.GetHeaderTableName("Digitalizador_Articulo69"); //5.1.0.20
                // Without a resolved book, the method returns the empty DataTable created at the
                // start, without running any SQL.
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    sb.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    sb.AppendLine(string.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =1", HeaderTableName2));
                    sb.AppendLine("create table #Articulo69B (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),InfoSATpresunto nvarchar(2000),InfoDOFpresunto nvarchar(2000),InfoDesvirtuaron nvarchar(2000),InfoDefinitivo nvarchar(100),FechaSATpresunto nvarchar(100),FechaDOFpresunto nvarchar(100),FechaSATdesvirtuaron nvarchar(100),FechaDOFdesvirtuaron nvarchar(100),FechaSATdefinitivo nvarchar(100),FechaDOFdefinitivo nvarchar(100),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");
                    sb.AppendLine("declare @ID int");
                    sb.AppendLine("declare @RFC nvarchar(30)");
                    sb.AppendLine("set @ID =0");
                    sb.AppendLine("set @RFC =''");
                    // The cursor walks the distinct active RFCs that pass the filters. For each
                    // one, the loop copies only its most recently added row, so an RFC with rows
                    // under both origins yields just the newest of them.
                    sb.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    // Each filter is inserted as plain text after num_doc>0. It either begins with
                    // " and" or is a single space when not used.
                    sb.AppendLine(string.Format("SELECT distinct rfc from {0} where num_doc>0 {1} {2}", HeaderTableName, Campofecha, OrigenFiltro));
                    sb.AppendLine("OPEN #ListaNegra  ");
                    // This fetch before the loop and the one at its end are both required.
                    // @@FETCH_STATUS stays 0 while rows remain, turns nonzero after the last row
                    // and ends the WHILE.
                    sb.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    sb.AppendLine("INTO @RFC");
                    sb.AppendLine("WHILE @@FETCH_STATUS = 0  ");
                    sb.AppendLine("BEGIN  ");
                    sb.AppendLine("insert into #Articulo69B ");
                    sb.AppendLine("select top 1 A69B.num_doc,A69B.rfc,A69B.RazonSocial, A69B.Tipo,A69B.InfoSATpresunto, A69B.InfoDOFpresunto, A69B.InfoDesvirtuaron, A69B.InfoDefinitivo, A69B.FechaSATpresunto, A69B.FechaDOFpresunto,");
                    sb.AppendLine("A69B.FechaSATdesvirtuaron,A69B.FechaDOFdesvirtuaron,A69B.FechaSATdefinitivo,A69B.FechaDOFdefinitivo,A69B.IsArticulo69,A69B.EstatusInvestigacion,A69B.Origen,0,Dc.Adjunto");
                    sb.AppendLine(String.Format("from {0} A69B", HeaderTableName));
                    sb.AppendLine(String.Format("left outer join  #DocDi Dc on A69B.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC "));
                    sb.AppendLine(string.Format("where A69B.num_doc>0 and A69B.RFC=@RFC order by A69B.FHA_ALTA desc", HeaderTableName));
                    sb.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    sb.AppendLine("END");
                    // The cursor is closed and deallocated before the final SELECT, so its name is
                    // free when the next batch declares it again.
                    sb.AppendLine("CLOSE #ListaNegra");
                    sb.AppendLine("DEALLOCATE #ListaNegra ");
                    sb.AppendLine("select ID,RFC,RazonSocial,Tipo ,InfoSATpresunto,InfoDOFpresunto,InfoDesvirtuaron,InfoDefinitivo ,cast ((FechaSATpresunto) as date) as FechaSATpresunto ,cast((FechaDOFpresunto) as date) as FechaDOFpresunto,");
                    sb.AppendLine("cast ((FechaSATdesvirtuaron) as date )as FechaSATdesvirtuaron ,cast((FechaDOFdesvirtuaron) as date) as FechaDOFdesvirtuaron  ,cast((FechaSATdefinitivo) as date) as FechaSATdefinitivo ,cast((FechaDOFdefinitivo) as date) as FechaDOFdefinitivo,IsArticulo69,EstatusInvestigacion,Origen,Marcar,Adjuntos  from #Articulo69B ");
                    sb.AppendLine("order by ID,Origen");
                    sb.AppendLine("drop table #Articulo69B");
                    sb.AppendLine("drop table #DocDi");
                    return importedRFCs = SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);
                }
                return importedRFCs;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Validates RFC
        /// </summary>
        /// <param name="RFC">RFC to validate</param>
        /// <param name="Tipo">RFC type</param>
        /// <returns>Number of documents</returns>
        public int ValidarRFC(string RFC, string Tipo) //5.2.3.16
        {
            DataTable importedRFCs = new DataTable();
            try
            {
                string[] status = { "Presunto", "Definitivo", "Desvirtuado", "Sentencia Favorable" };

                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Rows come back newest FHA_ALTA first, so the loop returns the num_doc of the
                    // most recent active row whose Tipo matches, ignoring case.
                    importedRFCs = SqlHelper.ExecuteDatatable(string.Format("select num_doc,RFC,RazonSocial,Tipo,InfoSATPresunto,InfoDOFPresunto,InfoDesvirtuaron,InfoDefinitivo,EstatusInvestigacion,FechaSATPresunto," +
                        "FechaDOFPresunto,FechaSATDesvirtuaron,FechaDOFDesvirtuaron,FechaSATDefinitivo,FechaDOFDefinitivo,IsArticulo69,EstatusInvestigacion,Origen from {0} where num_doc>0  and rfc='{1}'" +
                        " order by FHA_ALTA desc;", HeaderTableName, EscapeSqlValue(RFC)), ConnectionString);
                    if (importedRFCs != null && importedRFCs.Rows.Count > 0)
                    {
                        foreach (DataRow nRow in importedRFCs.Rows)
                        {
                            if (String.Compare(nRow["Tipo"].ToString(), Tipo, true) == 0) //5.2.3.16
                            {
                                return Convert.ToInt32(nRow["num_doc"].ToString());

                            }
                        }
                        // Returns 0 both when the RFC is listed but no row has that Tipo and when
                        // the RFC has no active row. It returns -1 only when the book name does
                        // not resolve.
                        return 0;
                    }
                    else
                        return 0;
                }
                return -1;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Updates the investigation status
        /// </summary>
        /// <param name="ListaID">ID's list</param>
        /// <param name="Estatus">New status</param>
        /// <returns>Number of affected elements</returns>
        public int CambiarEstatusInvestigacion(string ListaID, string Estatus)
        {
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString }; //5.1.0.11
                string HeaderTable = maestra.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(HeaderTable))
                {
                    // ListaID goes through FormatIdList, so "3, 8" becomes IN (3,8), and any
                    // non-numeric item throws before any SQL runs. Ids are matched as given, with
                    // no num_doc > 0 filter. The trailing SELECT @@ROWCOUNT makes the scalar the
                    // number of rows changed.
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("UPDATE {0} SET EstatusInvestigacion = '{1}' WHERE NUM_DOC in ({2}); SELECT @@ROWCOUNT;", HeaderTable, EscapeSqlValue(Estatus), FormatIdList(ListaID)), ConnectionString));
                }
                return -1;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Renames the old investigation statuses to the new ones
        /// </summary>
        public void ActualizacionNuevosEstatus()
        {
            // Unlike the other methods, this one has no try/catch, so any failure reaches the
            // caller with its original type and stack trace.
            CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
            string header = maestra.GetHeaderTableName(BookName);
            if (new CLS_Conf_Bloq(ConnectionString).GetBook(BookName) != null) // the book is in the catalogue (the header lookup gives its name for one that is not)
            {
                // Legacy statuses are mapped one to one, and only active rows change. None of the
                // new names equals an old one, so the order of the four statements does not
                // matter. The batch targets the book's header table.
                SqlHelper.ExecuteScalar(string.Format("UPDATE {0} SET EstatusInvestigacion = {1} WHERE EstatusInvestigacion = {2} and NUM_DOC>0;", header, "'En Plazo'", "'Pendiente'") +
                    string.Format("UPDATE {0} SET EstatusInvestigacion = {1} WHERE EstatusInvestigacion = {2} and NUM_DOC>0;", header, "'Presentado'", "'En Proceso'") +
                    string.Format("UPDATE {0} SET EstatusInvestigacion = {1} WHERE EstatusInvestigacion = {2} and NUM_DOC>0;", header, "'Resolución positiva'", "'Finalizado'") +
                    string.Format("UPDATE {0} SET EstatusInvestigacion = {1} WHERE EstatusInvestigacion = {2} and NUM_DOC>0;", header, "'Resolución negativa'", "'Remover Estatus'"), ConnectionString, 999);
            }
        }

        /// <summary>
        /// Gets the status of RFCs
        /// </summary>
        /// <returns>Collection</returns>
        public DataTable ValidarEstatusRFC(string RFC)
        {
            DataTable importedRFCs = new DataTable();
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Returns only the newest active row for the RFC. An unresolved book returns
                    // null here, not an empty table.
                    return importedRFCs = SqlHelper.ExecuteDatatable(string.Format("select top 1 * from {0} where num_doc>0 and rfc='{1}' order by FHA_ALTA desc;", HeaderTableName, EscapeSqlValue(RFC)), ConnectionString);
                }
                return null;

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Gets the status of RFCs with source
        /// </summary>
        /// <returns>Collection</returns>
        public DataTable ValidarEstatusRFC(string RFC, int Origen)
        {
            try
            {
                //Loads needed parameters
                Hashtable parametros = new Hashtable();
                // The values go to the stored procedure as named parameters in a Hashtable instead
                // of being spliced into text, which is why no escaping helper is called. The
                // article is fixed to 69B, and Origen is passed as the given int.
                parametros.Add("@ARTICULO", "69B");
                parametros.Add("@RFC", RFC);
                parametros.Add("@ORIGEN", Origen);
                return SqlHelper.GetTableFromStoredProcedure("usp_rpt_Articulo69_EstatusRFC", parametros, ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ValidarEstatusRFC: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Gets the list of RFC's
        /// </summary>
        /// <returns>Collection</returns>
        public DataTable GetListaRFC(string ListaRFC)
        {
            DataTable importedRFCs = new DataTable();
            StringBuilder sb = new StringBuilder();
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                string HeaderTableName2 = maestra.GetHeaderTableName("Digitalizador_Articulo69"); //5.1.0.20
                // An empty list becomes a pair of quotes, which QuoteSqlList strips and quotes
                // again. The IN clause then matches only RFCs equal to the empty string.
                if (string.IsNullOrEmpty(ListaRFC))
                {
                    ListaRFC = "''";
                }
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    sb.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    sb.AppendLine(string.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =1", HeaderTableName2));
                    sb.AppendLine("create table #Articulo69B (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),InfoSATpresunto nvarchar(2000),InfoDOFpresunto nvarchar(2000),InfoDesvirtuaron nvarchar(2000),InfoDefinitivo nvarchar(100),FechaSATpresunto nvarchar(100),FechaDOFpresunto nvarchar(100),FechaSATdesvirtuaron nvarchar(100),FechaDOFdesvirtuaron nvarchar(100),FechaSATdefinitivo nvarchar(100),FechaDOFdefinitivo nvarchar(100),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");
                    sb.AppendLine("declare @ID int");
                    sb.AppendLine("declare @RFC nvarchar(30)");
                    sb.AppendLine("set @ID =0");
                    sb.AppendLine("set @RFC =''");
                    sb.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    // Each list item is trimmed and quoted, so ABC, 'DEF' becomes IN
                    // ('ABC','DEF'). The loop that follows copies the newest row for each matched
                    // RFC, as the date-range overload does.
                    sb.AppendLine(string.Format("SELECT distinct rfc from {0} where num_doc>0 and  rfc in ({1})", HeaderTableName, QuoteSqlList(ListaRFC)));
                    sb.AppendLine("OPEN #ListaNegra  ");
                    sb.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    sb.AppendLine("INTO @RFC");
                    sb.AppendLine("WHILE @@FETCH_STATUS = 0  ");
                    sb.AppendLine("BEGIN  ");
                    sb.AppendLine("insert into #Articulo69B ");
                    sb.AppendLine("select top 1 A69B.num_doc,A69B.rfc,A69B.RazonSocial,A69B.Tipo,A69B.InfoSATpresunto, A69B.InfoDOFpresunto, A69B.InfoDesvirtuaron, A69B.InfoDefinitivo, A69B.FechaSATpresunto, A69B.FechaDOFpresunto,");
                    sb.AppendLine("A69B.FechaSATdesvirtuaron,A69B.FechaDOFdesvirtuaron,A69B.FechaSATdefinitivo,A69B.FechaDOFdefinitivo,A69B.IsArticulo69,A69B.EstatusInvestigacion,A69B.Origen,0,Dc.Adjunto");
                    sb.AppendLine(String.Format("from {0} A69B", HeaderTableName));
                    sb.AppendLine(String.Format("left outer join  #DocDi Dc on A69B.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC "));
                    sb.AppendLine(string.Format("where A69B.num_doc>0 and A69B.RFC=@RFC order by A69B.FHA_ALTA desc", HeaderTableName));
                    sb.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    sb.AppendLine("END");
                    sb.AppendLine("CLOSE #ListaNegra");
                    sb.AppendLine("DEALLOCATE #ListaNegra ");
                    sb.AppendLine("select ID,RFC,RazonSocial,Tipo ,InfoSATpresunto,InfoDOFpresunto,InfoDesvirtuaron,InfoDefinitivo ,cast ((FechaSATpresunto) as date) as FechaSATpresunto ,cast((FechaDOFpresunto) as date) as FechaDOFpresunto,");
                    sb.AppendLine("cast ((FechaSATdesvirtuaron) as date )as FechaSATdesvirtuaron ,cast((FechaDOFdesvirtuaron) as date) as FechaDOFdesvirtuaron  ,cast((FechaSATdefinitivo) as date) as FechaSATdefinitivo ,cast((FechaDOFdefinitivo) as date) as FechaDOFdefinitivo,IsArticulo69,EstatusInvestigacion,Origen,Marcar,Adjuntos  from #Articulo69B ");
                    sb.AppendLine("order by ID,Origen");
                    sb.AppendLine("drop table #Articulo69B");
                    sb.AppendLine("drop table #DocDi");
                    return importedRFCs = SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString); //5.2.2.5
                }
                return importedRFCs;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Gets the list of RFC's
        /// </summary>
        /// <returns>Collection</returns>
        public DataTable GetListaNegraRFC(string ListaRFC)//5.2.3.12
        {
            DataTable importedRFCs = new DataTable();
            StringBuilder sb = new StringBuilder();
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                string HeaderTableName2 = maestra.GetHeaderTableName("Digitalizador_Articulo69"); //5.1.0.20
                if (string.IsNullOrEmpty(ListaRFC))
                {
                    ListaRFC = "''";
                }
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    sb.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    sb.AppendLine(string.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =1", HeaderTableName2));
                    // Works like GetListaRFC(string), but the temp table and the final SELECT also
                    // carry FechaListaSAT and FechaActualizacionLista. In the output these two
                    // stay text and are not cast to date.
                    sb.AppendLine("create table #Articulo69B (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),InfoSATpresunto nvarchar(2000),InfoDOFpresunto nvarchar(2000),InfoDesvirtuaron nvarchar(2000),InfoDefinitivo nvarchar(100),FechaSATpresunto nvarchar(100),FechaDOFpresunto nvarchar(100),FechaSATdesvirtuaron nvarchar(100),FechaDOFdesvirtuaron nvarchar(100),FechaSATdefinitivo nvarchar(100),FechaDOFdefinitivo nvarchar(100),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),Origen nvarchar(50),Marcar Bit, Adjuntos BIT, FechaListaSAT nvarchar(100), FechaActualizacionLista nvarchar(100))");
                    sb.AppendLine("declare @ID int");
                    sb.AppendLine("declare @RFC nvarchar(30)");
                    sb.AppendLine("set @ID =0");
                    sb.AppendLine("set @RFC =''");
                    sb.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    sb.AppendLine(string.Format("SELECT distinct rfc from {0} where num_doc>0 and  rfc in ({1})", HeaderTableName, QuoteSqlList(ListaRFC)));
                    sb.AppendLine("OPEN #ListaNegra  ");
                    sb.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    sb.AppendLine("INTO @RFC");
                    sb.AppendLine("WHILE @@FETCH_STATUS = 0  ");
                    sb.AppendLine("BEGIN  ");
                    sb.AppendLine("insert into #Articulo69B ");
                    sb.AppendLine("select top 1 A69B.num_doc,A69B.rfc,A69B.RazonSocial,A69B.Tipo,A69B.InfoSATpresunto, A69B.InfoDOFpresunto, A69B.InfoDesvirtuaron, A69B.InfoDefinitivo, A69B.FechaSATpresunto, A69B.FechaDOFpresunto,");
                    // The two list dates are selected last, matching the two columns added at the
                    // end of #Articulo69B.
                    sb.AppendLine("A69B.FechaSATdesvirtuaron,A69B.FechaDOFdesvirtuaron,A69B.FechaSATdefinitivo,A69B.FechaDOFdefinitivo,A69B.IsArticulo69,A69B.EstatusInvestigacion,A69B.Origen,0,Dc.Adjunto, A69B.FechaListaSAT, A69B.FechaActualizacionLista ");
                    sb.AppendLine(String.Format("from {0} A69B", HeaderTableName));
                    sb.AppendLine(String.Format("left outer join  #DocDi Dc on A69B.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC "));
                    sb.AppendLine(string.Format("where A69B.num_doc>0 and A69B.RFC=@RFC order by A69B.FHA_ALTA desc", HeaderTableName));
                    sb.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    sb.AppendLine("END");
                    sb.AppendLine("CLOSE #ListaNegra");
                    sb.AppendLine("DEALLOCATE #ListaNegra ");
                    sb.AppendLine("select ID,RFC,RazonSocial,Tipo ,InfoSATpresunto,InfoDOFpresunto,InfoDesvirtuaron,InfoDefinitivo ,cast ((FechaSATpresunto) as date) as FechaSATpresunto ,cast((FechaDOFpresunto) as date) as FechaDOFpresunto,");
                    sb.AppendLine("cast ((FechaSATdesvirtuaron) as date )as FechaSATdesvirtuaron ,cast((FechaDOFdesvirtuaron) as date) as FechaDOFdesvirtuaron  ,cast((FechaSATdefinitivo) as date) as FechaSATdefinitivo ,cast((FechaDOFdefinitivo) as date) as FechaDOFdefinitivo,IsArticulo69,EstatusInvestigacion,Origen,Marcar,Adjuntos, FechaListaSAT, FechaActualizacionLista  from #Articulo69B ");
                    sb.AppendLine("order by ID,Origen");
                    sb.AppendLine("drop table #Articulo69B");
                    sb.AppendLine("drop table #DocDi");
                    return importedRFCs = SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);
                }
                return importedRFCs;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Gets the list of RFC's from other branches
        /// </summary>
        /// <param name="ConexionSucursales">String connection</param>
        /// <returns>Collection</returns>
        public DataTable GetListaRFCSucursales(string ConexionSucursales, string Empresa, string Division)
        {
            DataTable importedRFCs = new DataTable();
            StringBuilder sb = new StringBuilder();
            try
            {
                // Everything in this method, the header lookups included, runs on the branch
                // connection passed in, not on ConnectionString.
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConexionSucursales };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                string HeaderTableName2 = maestra.GetHeaderTableName("Digitalizador_Articulo69"); //5.1.0.20
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // FechaCambio is a datetime column here; GetRFCSListaNegra and
                    // GetRFCSListaNegraDetallado declare it as text.
                    sb.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),Origen nvarchar(50),Empresa nvarchar(2000),EstatusInvestigacion nvarchar(150),Usuario nvarchar(100),FechaCambio datetime, Division nvarchar(500))");
                    sb.AppendLine("declare @ID int");
                    sb.AppendLine("declare @RFC nvarchar(30)");
                    sb.AppendLine("set @ID =0");
                    sb.AppendLine("set @RFC =''");
                    sb.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    sb.AppendLine(string.Format("SELECT distinct rfc from {0} where num_doc>0", HeaderTableName));
                    sb.AppendLine("OPEN #ListaNegra  ");
                    sb.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    sb.AppendLine("INTO @RFC");
                    sb.AppendLine("WHILE @@FETCH_STATUS = 0  ");
                    sb.AppendLine("BEGIN  ");
                    sb.AppendLine("insert into #Articulo69 ");
                    // Empresa and Division are written into every row as constant columns. Empresa
                    // is escaped inside inline quotes, while Division goes through QuoteSqlValue,
                    // which also accepts a value that arrives already quoted.
                    sb.AppendLine(string.Format("select top 1 num_doc,rfc,RazonSocial,Tipo,Origen,'{0}',", EscapeSqlValue(Empresa)));
                    // Usuario takes ULTIMOUSR unless it is null or empty, and USUARIO otherwise.
                    // For FechaCambio, comparing a datetime with '' converts the empty string to
                    // the base date, so FHA_CAMBIO falls back to FHA_ALTA when it is null or holds
                    // that base date.
                    sb.AppendLine(string.Format("EstatusInvestigacion,case when isnull(ULTIMOUSR ,'' )='' then USUARIO else ULTIMOUSR end , case when isnull(FHA_CAMBIO,'' )='' then FHA_ALTA else FHA_CAMBIO end,{0} ", QuoteSqlValue(Division)));
                    sb.AppendLine(string.Format("from {0} where num_doc>0 and RFC=@RFC order by FHA_ALTA desc", HeaderTableName));
                    sb.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    sb.AppendLine("END");
                    sb.AppendLine("CLOSE #ListaNegra");
                    sb.AppendLine("DEALLOCATE #ListaNegra ");
                    // select * returns the columns in the temp table's declaration order, so
                    // consumers reading by position depend on that CREATE TABLE.
                    sb.AppendLine("select *  from #Articulo69 order by ID");
                    sb.AppendLine("drop table #Articulo69");
                    return importedRFCs = SqlHelper.ExecuteDatatable(sb.ToString(), ConexionSucursales);
                }
                return importedRFCs;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Gets the list of RFC's with status from other branches
        /// </summary>
        /// <param name="ConexionSucursales">String connection</param>
        /// <returns>Collection</returns>
        public DataTable GetRFCSListaNegra(string ConexionSucursales, string Empresa, string Division)
        {
            DataTable importedRFCs = new DataTable();
            StringBuilder sb = new StringBuilder();
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConexionSucursales };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                string HeaderTableName2 = maestra.GetHeaderTableName("Digitalizador_Articulo69"); //5.1.0.20
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // FechaCambio is nvarchar here, so the datetime chosen below is stored in the
                    // result as text in SQL Server's default conversion format.
                    sb.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),Origen nvarchar(50),Empresa nvarchar(2000),EstatusInvestigacion nvarchar(150),Usuario nvarchar(100),FechaCambio nvarchar(2000), Division nvarchar(500), InfoSATpresunto nvarchar(2000),InfoDOFpresunto nvarchar(2000),InfoDesvirtuaron nvarchar(2000),InfoDefinitivo nvarchar(100),FechaSATpresunto nvarchar(100),FechaDOFpresunto nvarchar(100),FechaSATdesvirtuaron nvarchar(100),FechaDOFdesvirtuaron nvarchar(100),FechaSATdefinitivo nvarchar(100),FechaDOFdefinitivo nvarchar(100), FechaListaSAT nvarchar(100), FechaActualizacionLista nvarchar(100))");
                    sb.AppendLine("declare @ID int");
                    sb.AppendLine("declare @RFC nvarchar(30)");
                    sb.AppendLine("set @ID =0");
                    sb.AppendLine("set @RFC =''");
                    sb.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    sb.AppendLine(string.Format("SELECT distinct rfc from {0} where num_doc>0", HeaderTableName));
                    sb.AppendLine("OPEN #ListaNegra  ");
                    sb.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    sb.AppendLine("INTO @RFC");
                    sb.AppendLine("WHILE @@FETCH_STATUS = 0  ");
                    sb.AppendLine("BEGIN  ");
                    sb.AppendLine("insert into #Articulo69 ");
                    sb.AppendLine(string.Format("select top 1 num_doc,rfc,RazonSocial,Tipo,Origen,'{0}',", EscapeSqlValue(Empresa)));
                    // Division is escaped and quoted inline here. A value that arrives already
                    // quoted therefore keeps its quotes, unlike in GetListaRFCSucursales.
                    sb.AppendLine(string.Format("EstatusInvestigacion,case when isnull(ULTIMOUSR ,'' )='' then USUARIO else ULTIMOUSR end , case when isnull(FHA_CAMBIO,'' )='' then FHA_ALTA else FHA_CAMBIO end,'{0}', InfoSATPresunto,InfoDOFPresunto, InfoDesvirtuaron, InfoDefinitivo, FechaSATPresunto, FechaDOFPresunto, FechaSATDesvirtuaron, FechaDOFDesvirtuaron, FechaSATDefinitivo, FechaDOFDefinitivo, FechaListaSAT, FechaActualizacionLista ", EscapeSqlValue(Division)));
                    sb.AppendLine(string.Format("from {0} where num_doc>0 and RFC=@RFC order by FHA_ALTA desc", HeaderTableName));
                    sb.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    sb.AppendLine("END");
                    sb.AppendLine("CLOSE #ListaNegra");
                    sb.AppendLine("DEALLOCATE #ListaNegra ");
                    sb.AppendLine("select *  from #Articulo69 order by ID");
                    sb.AppendLine("drop table #Articulo69");
                    // The batch text is written to RFC69B.txt before it runs.
                    CLS_FileAccess.WriteTextFile("RFC69B.txt", sb.ToString());
                    return importedRFCs = SqlHelper.ExecuteDatatable(sb.ToString(), ConexionSucursales);
                }
                return importedRFCs;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Gets the list of RFC's with status and invoice totals from other branches
        /// </summary>
        /// <param name="ConexionSucursales">String connection</param>
        /// <returns>Collection</returns>
        public DataTable GetRFCSListaNegraDetallado(string ConexionSucursales, string Empresa, string Division)
        {
            DataTable importedRFCs = new DataTable();
            StringBuilder sb = new StringBuilder();
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConexionSucursales };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                string HeaderTableName2 = maestra.GetHeaderTableName("Digitalizador_Articulo69"); //5.1.0.20
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    sb.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),Origen nvarchar(50),Empresa nvarchar(2000),EstatusInvestigacion nvarchar(150),Usuario nvarchar(100),FechaCambio nvarchar(500), Division nvarchar(500), InfoSATpresunto nvarchar(2000),InfoDOFpresunto nvarchar(2000),InfoDesvirtuaron nvarchar(2000),InfoDefinitivo nvarchar(100),FechaSATpresunto nvarchar(100),FechaDOFpresunto nvarchar(100),FechaSATdesvirtuaron nvarchar(100),FechaDOFdesvirtuaron nvarchar(100),FechaSATdefinitivo nvarchar(100),FechaDOFdefinitivo nvarchar(100), FechaListaSAT nvarchar(100), FechaActualizacionLista nvarchar(100))");
                    // Inside the loop, #TempCant collects per-RFC partial sums. After the loop,
                    // #TotalesFacturaje folds them into one row per RFC.
                    sb.AppendLine("create table #TotalesFacturaje (TotalFacturas float,TotalFacturasCancelado float,RFC nvarchar(30))");
                    sb.AppendLine("create table #TempCant (TotalFacturas float,TotalFacturasCancelado float,RFC nvarchar(30))");
                    sb.AppendLine("declare @ID int");
                    sb.AppendLine("declare @RFC nvarchar(30)");
                    sb.AppendLine("set @ID =0");
                    sb.AppendLine("set @RFC =''");
                    sb.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    sb.AppendLine(string.Format("SELECT distinct rfc from {0} where num_doc>0", HeaderTableName));
                    sb.AppendLine("OPEN #ListaNegra  ");
                    sb.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    sb.AppendLine("INTO @RFC");
                    sb.AppendLine("WHILE @@FETCH_STATUS = 0  ");
                    sb.AppendLine("BEGIN  ");
                    sb.AppendLine("insert into #TempCant ");
                    // Each gMaestraSAT group of receiver, issuer, origin and cancelled flag yields
                    // one row. Its sum goes to either the active or the cancelled column, and the
                    // other column is NULL. Ingreso adds, egreso and traslado subtract, and other
                    // types add 0. A null rate counts as 1, so an egreso of 200 with no rate
                    // contributes -200.
                    sb.AppendLine("SELECT Case when CanceladoSAT=0 then ");
                    sb.AppendLine("SUM(CASE WHEN UPPER(TipoComprobanteSAT)='INGRESO' then totalsat*iif(TipoCambioSAT is null,isnull(TipoCambioSAT,1),iif(TipoCambioSAT=0,replace(TipoCambioSAT,0,1),tipoCambioSAT)) WHEN UPPER(TipoComprobanteSAT)='EGRESO' then (totalsat*iif(TipoCambioSAT is null,isnull(TipoCambioSAT,1),iif(TipoCambioSAT=0,replace(TipoCambioSAT,0,1),tipoCambioSAT)))*-1 WHEN UPPER(TipoComprobanteSAT)='TRASLADO' then (totalsat*iif(TipoCambioSAT is null,isnull(TipoCambioSAT,1),iif(TipoCambioSAT=0,replace(TipoCambioSAT,0,1),tipoCambioSAT)))*-1 else 0 END) End AS TotalFacturas, ");
                    sb.AppendLine("Case when CanceladoSAT=1 then ");
                    sb.AppendLine("SUM(CASE WHEN UPPER(TipoComprobanteSAT)='INGRESO' then totalsat*iif(TipoCambioSAT is null,isnull(TipoCambioSAT,1),iif(TipoCambioSAT=0,replace(TipoCambioSAT,0,1),tipoCambioSAT)) WHEN UPPER(TipoComprobanteSAT)='EGRESO' then (totalsat*iif(TipoCambioSAT is null,isnull(TipoCambioSAT,1),iif(TipoCambioSAT=0,replace(TipoCambioSAT,0,1),tipoCambioSAT)))*-1 WHEN UPPER(TipoComprobanteSAT)='TRASLADO' then (totalsat*iif(TipoCambioSAT is null,isnull(TipoCambioSAT,1),iif(TipoCambioSAT=0,replace(TipoCambioSAT,0,1),tipoCambioSAT)))*-1 else 0 END) End AS TotalFacturasCancelado ");
                    // For client invoices the key is the receiver RFC, and for all others the
                    // issuer RFC. The totals therefore attach to the party on the origin's side.
                    sb.AppendLine(",IIF(OrigenSAT='Clientes',RFCReceptorSAT, RFCEmisorSAT) as RFC ");
                    // The loop reads every invoice in which the current RFC appears as either
                    // issuer or receiver.
                    sb.AppendLine("from gMaestraSAT where (RFCEmisorSAT= @RFC OR RFCReceptorSAT=@RFC) Group by RFCReceptorSAT, RFCEmisorSAT, OrigenSAT,CanceladoSAT ");
                    sb.AppendLine("insert into #Articulo69 ");
                    sb.AppendLine(string.Format("select top 1 num_doc,rfc,RazonSocial,Tipo,Origen,'{0}',", EscapeSqlValue(Empresa)));
                    // FechaCambio here is the DOF desvirtuaron date when set, else the DOF
                    // definitivo date, else the DOF presunto date. The other branch methods use
                    // the audit change or creation time instead.
                    sb.AppendLine(string.Format("EstatusInvestigacion,case when isnull(ULTIMOUSR ,'' )='' then USUARIO else ULTIMOUSR end ,iif(isnull(FechaDOFDesvirtuaron,'' )='',IIF(isnull(FechaDOFDefinitivo,'' )='',FechaDofPresunto,FechaDofDefinitivo),FechaDOFDesvirtuaron),'{0}', InfoSATPresunto,InfoDOFPresunto, InfoDesvirtuaron, InfoDefinitivo, FechaSATPresunto, FechaDOFPresunto, FechaSATDesvirtuaron, FechaDOFDesvirtuaron, FechaSATDefinitivo, FechaDOFDefinitivo, FechaListaSAT, FechaActualizacionLista ", EscapeSqlValue(Division)));

                    sb.AppendLine(string.Format("from {0} where num_doc>0 and RFC=@RFC order by FHA_ALTA desc", HeaderTableName));
                    sb.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    sb.AppendLine("END");
                    sb.AppendLine("CLOSE #ListaNegra");
                    sb.AppendLine("DEALLOCATE #ListaNegra ");
                    sb.AppendLine("insert into #TotalesFacturaje");
                    // Sums are rounded into numeric(36,2), and a null sum becomes 0. An RFC with
                    // only cancelled invoices therefore shows TotalFacturas 0.
                    sb.AppendLine("select iif(SUM(TotalFacturas) is null,0,CAST(SUM(TotalFacturas) as numeric(36,2))) , iif(SUM(TotalFacturasCancelado) is null,0,CAST(SUM(TotalFacturasCancelado) as numeric(36,2))), RFC from #TempCant group by RFC");
                    // The left join keeps listed RFCs that have no invoices; their two totals come
                    // back NULL.
                    sb.AppendLine("select A69.*,TF.TotalFacturas,TF.TotalFacturasCancelado from #Articulo69 A69 left join #TotalesFacturaje TF on A69.RFC=TF.RFC order by ID");
                    // The file is written before the drop statements are appended, so it holds the
                    // batch only up to the final SELECT.
                    CLS_FileAccess.WriteTextFile("RFC69B.txt", sb.ToString());
                    sb.AppendLine("drop table #Articulo69");
                    sb.AppendLine("drop table #TotalesFacturaje");
                    sb.AppendLine("drop table #TempCant");
                    return importedRFCs = SqlHelper.ExecuteDatatable(sb.ToString(), ConexionSucursales);
                }
                return importedRFCs;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Gets client list
        /// </summary>
        /// <returns>Collection</returns>
        public List<CLS_ClientInfo> GetClients() //5.2.3.9 
        {
            try
            {
                // Like GetSuppliers, this call does not hand ConnectionString to the DAL it
                // creates.
                return new CLS_ClientDAL().GetAll(); //5.1.0.20

            }
            catch (Exception e)
            {
                throw new Exception(string.Format("CLS_Articulo69DAL.GetClients: {0}", e.Message));
            }
        }

        /// <summary>
        /// Validates if a RFC is currently registered in eClient or eSupplier
        /// </summary>
        /// <param name="RFC">RFC to validate</param>
        public string ValidarOrigenRFC(string RFC)
        {

            string NUM_DOCRFC = string.Empty;
            DataTable Datos = new DataTable();
            string HeaderTableNameClientes = string.Empty;
            string HeaderTableNameProveedore = string.Empty;

            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                HeaderTableNameProveedore = maestra.GetHeaderTableName("eSupplier");
                HeaderTableNameClientes = maestra.GetHeaderTableName("eClient");

                // Suppliers are checked first, so an RFC active in both books reports Proveedores.
                if (!string.IsNullOrEmpty(HeaderTableNameProveedore))
                {
                    Datos = SqlHelper.ExecuteDatatable(string.Format("select * from {0} where num_doc>0 and  rfc='{1}'", HeaderTableNameProveedore, EscapeSqlValue(RFC)), ConnectionString);
                    if (Datos != null && Datos.Rows.Count > 0)
                    {
                        return "Proveedores";
                    }
                }

                if (!string.IsNullOrEmpty(HeaderTableNameClientes))
                {
                    Datos = SqlHelper.ExecuteDatatable(string.Format("select * from {0} where num_doc>0 and rfc='{1}';", HeaderTableNameClientes, EscapeSqlValue(RFC)), ConnectionString);
                    if (Datos != null && Datos.Rows.Count > 0)
                    {
                        return "Clientes";
                    }
                }

                // The empty string means neither book has an active row for the RFC, or neither
                // book name resolved.
                return string.Empty;
            }
            catch (Exception)
            {
                // Any failure is caught and reported as the empty string, the same value as "not
                // found".
                return string.Empty;
            }
        }

        /// <summary>
        /// Gets the list of RFC's by date
        /// </summary>
        /// <param name="FHAINI">Start date</param>
        /// <param name="FHAFIN">End date</param>
        /// <param name="Campo">Field name</param>
        /// <param name="Origen">Source</param>
        /// <param name="ListaRFC">List of RFC's to filter</param>
        /// <returns>Collection</returns>
        public DataTable GetListaRFC(string FHAINI, string FHAFIN, string Campo, string Origen, string ListaRFC)
        {
            DataTable importedRFCs = new DataTable();
            StringBuilder sb = new StringBuilder();
            string Campofecha = string.Empty;
            string OrigenFiltro = string.Empty;
            string ListRFC = string.Empty;
            try
            {
                if (Campo == "Todos")
                {
                    Campofecha = " ";
                    if (Origen == "Todos")
                    {
                        OrigenFiltro = " ";
                    }
                    else
                    {
                        OrigenFiltro = string.Format(" and origen ='{0}'", EscapeSqlValue(Origen));
                    }
                }
                else
                {
                    Campofecha = string.Format(" and dateadd(dd, datediff(dd, 0, {0}), 0) BETWEEN dateadd(dd, datediff(dd, 0, '{1}'), 0) and dateadd(dd, datediff(dd, 0, '{2}'), 0)", QuoteSqlIdentifier(Campo), EscapeSqlValue(FHAINI), EscapeSqlValue(FHAFIN));
                    if (Origen == "Todos")
                    {
                        OrigenFiltro = " ";
                    }
                    else
                    {
                        OrigenFiltro = string.Format(" and origen ='{0}'", EscapeSqlValue(Origen));
                    }
                }
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                string HeaderTableName2 = maestra.GetHeaderTableName("Digitalizador_Articulo69"); //5.1.0.20

                if (string.IsNullOrEmpty(ListaRFC))
                {
                    ListaRFC = "''";
                }
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    sb.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    sb.AppendLine(string.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =1", HeaderTableName2));
                    sb.AppendLine("create table #Articulo69B (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),InfoSATpresunto nvarchar(2000),InfoDOFpresunto nvarchar(2000),InfoDesvirtuaron nvarchar(2000),InfoDefinitivo nvarchar(100),FechaSATpresunto nvarchar(100),FechaDOFpresunto nvarchar(100),FechaSATdesvirtuaron nvarchar(100),FechaDOFdesvirtuaron nvarchar(100),FechaSATdefinitivo nvarchar(100),FechaDOFdefinitivo nvarchar(100), FechaListaSAT nvarchar(100), FechaActualizacionLista nvarchar(100), IsArticulo69 bit,EstatusInvestigacion nvarchar(150),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");
                    sb.AppendLine("declare @ID int");
                    sb.AppendLine("declare @RFC nvarchar(30)");
                    sb.AppendLine("set @ID =0");
                    sb.AppendLine("set @RFC =''");
                    sb.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    // The RFC list, date range and origin all filter the cursor's driving query,
                    // so only listed RFCs with an active row inside the range are visited. The
                    // copied row is then that RFC's newest row overall, which need not be the one
                    // inside the range.
                    sb.AppendLine(string.Format("SELECT distinct rfc from {0} where num_doc>0 and rfc in({1}) {2} {3}", HeaderTableName, QuoteSqlList(ListaRFC), Campofecha, OrigenFiltro));
                    sb.AppendLine("OPEN #ListaNegra  ");
                    sb.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    sb.AppendLine("INTO @RFC");
                    sb.AppendLine("WHILE @@FETCH_STATUS = 0  ");
                    sb.AppendLine("BEGIN  ");
                    sb.AppendLine("insert into #Articulo69B ");
                    sb.AppendLine("select top 1 A69B.num_doc,A69B.rfc,A69B.RazonSocial, A69B.Tipo,A69B.InfoSATpresunto, A69B.InfoDOFpresunto, A69B.InfoDesvirtuaron, A69B.InfoDefinitivo, A69B.FechaSATpresunto, A69B.FechaDOFpresunto,");
                    // The list dates are selected as FechaListaSAT then FechaActualizacionLista,
                    // the same order as the temporary table columns.
                    sb.AppendLine("A69B.FechaSATdesvirtuaron,A69B.FechaDOFdesvirtuaron,A69B.FechaSATdefinitivo,A69B.FechaDOFdefinitivo, A69B.FechaListaSAT,A69B.FechaActualizacionLista,A69B.IsArticulo69,A69B.EstatusInvestigacion,A69B.Origen,0,Dc.Adjunto ");
                    sb.AppendLine(String.Format("from {0} A69B", HeaderTableName));
                    sb.AppendLine(String.Format("left outer join  #DocDi Dc on A69B.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC "));
                    sb.AppendLine(string.Format("where A69B.num_doc>0 and A69B.RFC=@RFC order by A69B.FHA_ALTA desc", HeaderTableName));
                    sb.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    sb.AppendLine("END");
                    sb.AppendLine("CLOSE #ListaNegra");
                    sb.AppendLine("DEALLOCATE #ListaNegra ");
                    sb.AppendLine("select ID,RFC,RazonSocial,Tipo ,InfoSATpresunto,InfoDOFpresunto,InfoDesvirtuaron,InfoDefinitivo ,cast ((FechaSATpresunto) as date) as FechaSATpresunto ,cast((FechaDOFpresunto) as date) as FechaDOFpresunto,");
                    // The output lists FechaActualizacionLista before FechaListaSAT, the reverse
                    // of the temp table order, and casts both to date.
                    sb.AppendLine("cast ((FechaSATdesvirtuaron) as date )as FechaSATdesvirtuaron ,cast((FechaDOFdesvirtuaron) as date) as FechaDOFdesvirtuaron  ,cast((FechaSATdefinitivo) as date) as FechaSATdefinitivo ,cast((FechaDOFdefinitivo) as date) as FechaDOFdefinitivo, cast(FechaActualizacionLista as date) as FechaActualizacionLista, cast(FechaListaSAT as date) as FechaListaSAT,IsArticulo69,EstatusInvestigacion,Origen,Marcar,Adjuntos  from #Articulo69B ");
                    sb.AppendLine("order by ID,Origen");
                    sb.AppendLine("drop table #Articulo69B");
                    sb.AppendLine("drop table #DocDi");
                    return importedRFCs = SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);
                }
                return importedRFCs;
            }
            catch (Exception ex)
            {
                // Unlike most methods here, the rewrapped message starts with the method name.
                throw new Exception(string.Format("GetListaRFC: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Gets a list history
        /// </summary>
        /// <returns>List</returns>
        public DataTable GetListaRFCHistorial()
        {
            DataTable importedRFCs = new DataTable();
            StringBuilder sb = new StringBuilder();
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                string HeaderTableName2 = maestra.GetHeaderTableName("Digitalizador_Articulo69"); //5.1.0.20
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    sb.Clear();
                    sb.AppendLine("create table #Articulo69B (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),Origen nvarchar(50),FechaActualizacion DateTime)");
                    sb.AppendLine("");
                    sb.AppendLine("insert into #Articulo69B ");
                    // FechaActualizacion is the last change time, or the creation time when the
                    // row was never changed.
                    sb.AppendLine("select A69B.num_doc,A69B.rfc,A69B.RazonSocial,A69B.Tipo,A69B.IsArticulo69,A69B.EstatusInvestigacion,A69B.Origen,CASE WHEN A69B.FHA_CAMBIO is null THEN A69B.FHA_ALTA ELSE A69B.FHA_CAMBIO END ");
                    // Like GetListaRFC(), this reads the literal book name rather than the
                    // resolved header table.
                    sb.AppendLine("from " + BookName + " A69B");
                    // Only rows with a non-empty EstatusInvestigacion enter the history.
                    sb.AppendLine("where num_doc > 0 and ISNULL(A69B.EstatusInvestigacion,'')<>''");
                    sb.AppendLine("");
                    sb.AppendLine("-- RFCs duplicados");
                    // Deduplication follows the same steps as GetListaRFC(), keyed on
                    // FechaActualizacion. For each repeated RFC and origin, the row with the
                    // latest update time is kept.
                    sb.AppendLine("select rfc, origen, max(FechaActualizacion) as FechaActualizacion into #Duplicados from #Articulo69B ");
                    sb.AppendLine("where rfc in (SELECT RFC FROM #Articulo69B GROUP BY RFC HAVING COUNT(RFC)>1) group by rfc, origen");
                    sb.AppendLine("");
                    sb.AppendLine(" -- Registros que salvaremos, la fecha de inicio mas reciente de la publicacion");
                    sb.AppendLine("select d.rfc, d.origen, d.FechaActualizacion, a.Id");
                    sb.AppendLine("into #Salvados");
                    sb.AppendLine("from #Duplicados d left outer join #Articulo69B a on (a.rfc = d.rfc and a.Origen = d.Origen and a.FechaActualizacion = a.FechaActualizacion and a.Id in (select top 1 x.id from #Articulo69B x where x.rfc = d.RFC and x.Origen = d.Origen and x.FechaActualizacion = d.FechaActualizacion))");
                    sb.AppendLine("order by d.RFC, d.Origen, d.FechaActualizacion");
                    sb.AppendLine("");
                    sb.AppendLine("-- Boramos los registros duplicados");
                    sb.AppendLine("delete #Articulo69B");
                    sb.AppendLine("where RFC in (SELECT a.RFC FROM #Articulo69B a GROUP BY a.RFC HAVING COUNT(a.RFC)>1)");
                    sb.AppendLine("and ID not in (select s.Id from #Salvados s)");
                    sb.AppendLine("");
                    sb.AppendLine("select ID, RFC, RazonSocial, Tipo, IsArticulo69, EstatusInvestigacion, Origen, cast((FechaActualizacion) as Date) FechaActualizacion from #Articulo69B ");
                    sb.AppendLine("order by ID, Origen");
                    sb.AppendLine("drop table #Articulo69B");
                    sb.AppendLine("drop table #Duplicados");
                    sb.AppendLine("drop table #Salvados");
                    return importedRFCs = SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);
                }
                return importedRFCs;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Deletes an entity by RFC
        /// </summary>
        /// <param name="RFC">RFC to delete</param>
        public int DeleteByRFC(string RFC)
        {
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString};
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Negates every active row with that RFC in one statement, under both origins
                    // at once. Returns int.MinValue when the book does not resolve.
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC >0 and RFC='{1}';", HeaderTableName, EscapeSqlValue(RFC)), ConnectionString));
                }
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Gets the list of RFC's by Id
        /// </summary>
        /// <returns>Collection</returns>
        public DataTable GetListaRFCById(string ListaRFC)
        {
            DataTable importedRFCs = new DataTable();
            StringBuilder sb = new StringBuilder();
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                string HeaderTableName2 = maestra.GetHeaderTableName("Digitalizador_Articulo69"); //5.1.0.20
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    sb.Clear();
                    sb.AppendLine("create table #Articulo69B (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),Origen nvarchar(50),FechaActualizacion DateTime)");
                    sb.AppendLine("");
                    sb.AppendLine("insert into #Articulo69B ");
                    // IIF applies the same fallback as the CASE in GetListaRFCHistorial: the
                    // change time, or the creation time when there is none.
                    sb.AppendLine("select A69B.num_doc,A69B.rfc,A69B.RazonSocial,A69B.Tipo,A69B.IsArticulo69,A69B.EstatusInvestigacion,A69B.Origen,IIF(A69B.FHA_CAMBIO is null,A69B.FHA_ALTA,A69B.FHA_CAMBIO)");
                    sb.AppendLine("from " + BookName + " A69B");
                    // ListaRFC here carries ids, not RFCs. FormatIdList turns "5,9" into IN (5,9)
                    // and throws on any non-numeric item.
                    sb.AppendLine(String.Format("where num_doc > 0 and NUM_DOC IN ({0})", FormatIdList(ListaRFC)));
                    sb.AppendLine("");
                    sb.AppendLine("-- RFCs duplicados");
                    sb.AppendLine("select rfc, origen, max(FechaActualizacion) as FechaActualizacion into #Duplicados from #Articulo69B ");
                    sb.AppendLine("where rfc in (SELECT RFC FROM #Articulo69B GROUP BY RFC HAVING COUNT(RFC)>1) group by rfc, origen");
                    sb.AppendLine("");
                    sb.AppendLine(" -- Registros que salvaremos, la fecha de inicio mas reciente de la publicacion");
                    sb.AppendLine("select d.rfc, d.origen, d.FechaActualizacion, a.Id");
                    sb.AppendLine("into #Salvados");
                    sb.AppendLine("from #Duplicados d left outer join #Articulo69B a on (a.rfc = d.rfc and a.Origen = d.Origen and a.FechaActualizacion = a.FechaActualizacion and a.Id in (select top 1 x.id from #Articulo69B x where x.rfc = d.RFC and x.Origen = d.Origen and x.FechaActualizacion = d.FechaActualizacion))");
                    sb.AppendLine("order by d.RFC, d.Origen, d.FechaActualizacion");
                    sb.AppendLine("");
                    sb.AppendLine("-- Boramos los registros duplicados");
                    sb.AppendLine("delete #Articulo69B");
                    sb.AppendLine("where RFC in (SELECT a.RFC FROM #Articulo69B a GROUP BY a.RFC HAVING COUNT(a.RFC)>1)");
                    sb.AppendLine("and ID not in (select s.Id from #Salvados s)");
                    sb.AppendLine("");
                    sb.AppendLine("select ID, RFC, RazonSocial, Tipo, IsArticulo69, EstatusInvestigacion, Origen, cast((FechaActualizacion) as Date) FechaActualizacion from #Articulo69B ");
                    sb.AppendLine("order by ID, Origen");
                    sb.AppendLine("drop table #Articulo69B");
                    sb.AppendLine("drop table #Duplicados");
                    sb.AppendLine("drop table #Salvados");
                    return importedRFCs = SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);
                }
                return importedRFCs;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Reloads the book with the flagged RFC's of clients and/or suppliers
        /// </summary>
        /// <returns>Collection</returns>
        public DataTable GetBoletinados(int tipo)
        {
            try
            {
                DataTable importedRFCs = new DataTable();
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                string eSupplier = maestra.GetHeaderTableName("eSupplier");
                StringBuilder sb = new StringBuilder();
                // TRUNCATE is the first statement of the batch and empties the whole book, active
                // and soft-deleted rows alike. Each call then rebuilds the book from LN69b.
                sb.AppendLine(string.Format("TRUNCATE TABLE {0}", HeaderTableName));
                string where = string.Empty;
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // tipo is cast to TipoConsulta, and Clientes, Proveedores or Ambos decide
                    // which inserts are added. A value matching none leaves a batch that only
                    // truncates, numbers nothing and selects from the empty book.
                    if ((TipoConsulta)tipo==TipoConsulta.Clientes || (TipoConsulta)tipo ==TipoConsulta.Ambos)
                    {
                        where = "WHERE ORIGEN='Clientes'";
                        sb.AppendFormat("INSERT INTO {0}(RFC,RAZONSOCIAL,TIPO,infosatpresunto,infodofpresunto,infodesvirtuaron,infodefinitivo, ", HeaderTableName);
                        sb.Append("ISARTICULO69, ESTATUSINVESTIGACION, ORIGEN, FechaSATPresunto, fechadofpresunto, fechasatdesvirtuaron, fechadofdesvirtuaron, fechasatdefinitivo, fechadofdefinitivo)");
                        // Each copied row gets IsArticulo69 1, an empty investigation status and
                        // its origin as a literal.
                        sb.AppendLine("SELECT RFC, NOMBRE,TIPO, infosatpresunto,infodofpresunto,infodesvirtuaron,infodefinitivo, 1,'', 'Clientes',");
                        // SUBSTRING from position 0 for 11 characters returns the first 10, and
                        // style 103 reads them as dd/mm/yyyy. Any time part after the date is
                        // dropped, and a blank value becomes NULL. The same rule repeats for each
                        // date below.
                        sb.AppendLine("CASE WHEN LEN(ISNULL(fhasatpresunto, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhasatpresunto,0, 11),103)END, ");
                        sb.AppendLine("CASE WHEN LEN(ISNULL(fhadofpresunto, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhadofpresunto,0, 11),103)END, ");
                        sb.AppendLine("CASE WHEN LEN(ISNULL(fhasatdesvirtuaron, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhasatdesvirtuaron,0, 11),103)END, ");
                        sb.AppendLine("CASE WHEN LEN(ISNULL(fhadofdesvirtuaron, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhadofdesvirtuaron,0, 11),103)END, ");
                        sb.AppendLine("CASE WHEN LEN(ISNULL(fhasatdefinitivos, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhasatdefinitivos,0, 11),103)END, ");
                        sb.AppendLine("CASE WHEN LEN(ISNULL(fhadofdefinitivos, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhadofdefinitivos,0, 11),103)END");
                        // Client RFCs are matched against the literal ECLIENT table, while
                        // suppliers use the resolved eSupplier header table.
                        sb.AppendLine("FROM LN69b AS LN WHERE RFC IN (SELECT RFC FROM ECLIENT WHERE NUM_DOC > 0);");
                    }
                    if ((TipoConsulta)tipo == TipoConsulta.Proveedores || (TipoConsulta)tipo == TipoConsulta.Ambos)
                    {
                        // With both origins loaded, where is cleared and the final SELECT returns
                        // every row. With one origin, it filters to that origin.
                        if (string.IsNullOrEmpty(where))
                        {
                            where = "WHERE ORIGEN='Proveedores'";
                        }
                        else
                        {
                            where = "";
                        }
                        sb.AppendFormat("INSERT INTO {0}(RFC,RAZONSOCIAL,TIPO,infosatpresunto,infodofpresunto,infodesvirtuaron,infodefinitivo, ISARTICULO69,ESTATUSINVESTIGACION,ORIGEN, ", HeaderTableName);
                        sb.Append(" FechaSATPresunto,fechadofpresunto,fechasatdesvirtuaron,fechadofdesvirtuaron,fechasatdefinitivo,fechadofdefinitivo)");
                        sb.AppendLine("SELECT RFC, NOMBRE,TIPO, infosatpresunto,infodofpresunto,infodesvirtuaron,infodefinitivo, 1,'', 'Proveedores', ");
                        sb.AppendLine("CASE WHEN LEN(ISNULL(fhasatpresunto, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhasatpresunto,0, 11),103)END, ");
                        sb.AppendLine("CASE WHEN LEN(ISNULL(fhadofpresunto, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhadofpresunto,0, 11),103)END, ");
                        sb.AppendLine("CASE WHEN LEN(ISNULL(fhasatdesvirtuaron, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhasatdesvirtuaron,0, 11),103)END, ");
                        sb.AppendLine("CASE WHEN LEN(ISNULL(fhadofdesvirtuaron, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhadofdesvirtuaron,0, 11),103)END, ");
                        sb.AppendLine("CASE WHEN LEN(ISNULL(fhasatdefinitivos, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhasatdefinitivos,0, 11),103)END, ");
                        sb.AppendLine("CASE WHEN LEN(ISNULL(fhadofdefinitivos, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhadofdefinitivos,0, 11),103)END ");
                        sb.AppendFormat("FROM LN69b AS LN WHERE RFC IN (SELECT RFC FROM {0} WHERE NUM_DOC > 0);", eSupplier);
                    }


                    // The inserted rows have NUM_DOC NULL, and the batch numbers them from the
                    // book's FOL_ACT counter in DBCONF_BLOQ. @NUM_DOC starts at FOL_ACT - 1, so
                    // the first row receives FOL_ACT. Without an active counter row, @NUM_DOC is
                    // NULL and the new rows keep a NULL NUM_DOC.
                    sb.AppendLine("DECLARE @NUM_DOC NUMERIC;");
                    sb.AppendFormat("SET @NUM_DOC = ((SELECT TOP 1 FOL_ACT FROM DBCONF_BLOQ WHERE DES_BLOQ='{0}' AND ESTATUS='A' )-1);", HeaderTableName);
                    // The combined variable-and-column SET adds one per row, which gives
                    // consecutive numbers; MAXDOP 1 keeps the update on a single thread. Example:
                    // FOL_ACT 50 and three new rows give 50, 51 and 52.
                    sb.AppendFormat("UPDATE {0} SET @NUM_DOC = NUM_DOC= @NUM_DOC + 1 WHERE NUM_DOC IS NULL  OPTION(MAXDOP 1);", HeaderTableName);
                    // @NUM_DOC now holds the last number used, so in that example FOL_ACT becomes
                    // 53, the next free number.
                    sb.AppendFormat("UPDATE DBCONF_BLOQ SET FOL_ACT=@NUM_DOC+1 WHERE DES_BLOQ='{0}';", HeaderTableName);
                    sb.AppendFormat("SELECT * FROM {0} {1}", HeaderTableName,where);
                    importedRFCs = SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);
                    // An empty result returns null instead of the empty table.
                    if (importedRFCs != null && importedRFCs.Rows.Count>0)
                    {
                        return importedRFCs;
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
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetBoletinados: {0}", ex.Message));
            }
        }//5.2.3.12


        /// <summary>
        /// Gets the flagged RFC's of a list
        /// </summary>
        /// <returns>Collection</returns>
        public DataTable GetBoletinadosRFC(string RFCs)
        {
            try
            {
                // The rows come straight from LN69b for the quoted RFCs; the book only supplies
                // the ID, through a left join on active rows. An RFC with more than one active
                // book row comes back once for each of those rows.
                DataTable importedRFCs = new DataTable();
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Origen is always reported as 'Clientes' here. A list row without an active
                    // book row comes back with the isnull fallback ID 0.
                    importedRFCs = SqlHelper.ExecuteDatatable(string.Format("select isnull({0}.NUM_DOC,0) as ID, ln.RFC,ln.Nombre as RazonSocial, ln.Tipo,ln.InfoSATpresunto,ln.InfoDOFpresunto, ln.InfoDesvirtuaron, ln.InfoDefinitivo, ln.FhaSATpresunto as FechaSATPresunto, ln.FhaDOFpresunto as FechaDOFPresunto,"+
                        "ln.FhaSATdesvirtuaron as FechaSATDesvirtuaron,ln.FhaDOFdesvirtuaron as FechaDOFDesvirtuaron, ln.FhaSATdefinitivos as FechaSATDefinitivo, ln.FhaDOFdefinitivos as FechaDOFDefinitivo, '' as EstatusInvestigacion, 'Clientes' as Origen, isnull(ln.Descargado, 0) as IsArticulo69 from ln69b as ln left join {0} on {0}.rfc = ln.rfc AND {0}.NUM_DOC > 0 WHERE ln.RFC in ({1});",
                        HeaderTableName, QuoteSqlList(RFCs)), ConnectionString);
                    if (importedRFCs != null && importedRFCs.Rows.Count > 0)
                    {
                        return importedRFCs;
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
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetBoletinadosRFC: {0}", ex.Message));
            }
        }//5.2.3.12

        /// <summary>
        /// Checks whether the list was verified today
        /// </summary>
        /// <returns>True when verified today</returns>
        public bool isVerifiedToday()
        {
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString }; //5.1.0.11
                // The IF EXISTS guard lets the query run when ln69b is absent, in which case it
                // returns the empty string. TOP 1 without ORDER BY takes whichever non-null
                // FHA_CAMBIO the server reads first.
                object result = SqlHelper.ExecuteScalar(string.Format("IF (EXISTS (SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES  WHERE TABLE_NAME = 'ln69b')) SELECT top 1 FHA_CAMBIO from ln69b where FHA_CAMBIO is not null ELSE SELECT ''"), ConnectionString);
                if(result!= null && !string.IsNullOrEmpty(result.ToString()))
                {
                    // The date of the stored FHA_CAMBIO is compared with today's date.
                    DateTime date = Convert.ToDateTime(result);
                    // Days is 0 only on the same calendar day. A stored date in the future gives a
                    // negative count and also returns false.
                    if ((DateTime.Today - date.Date).Days==0)
                    {
                        return true;
                    }
                    return false;
                }
                return false;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("isVerifiedToday: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Deletes the RFC's that are no longer clients or suppliers
        /// </summary>
        /// <returns>1 when executed</returns>
        public int DeleteRFC()
        {
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                string HeaderTableNameClientes = maestra.GetHeaderTableName("eClient");
                string HeaderTableNameProveedore = maestra.GetHeaderTableName("eSupplier");
                if (!string.IsNullOrEmpty(HeaderTableNameClientes) || !string.IsNullOrEmpty(HeaderTableNameProveedore))
                {
                    // A book row is soft-deleted only when its RFC has no active client row and no
                    // active supplier row. The method returns 1 whenever the statement is issued,
                    // regardless of how many rows changed. A book that does not resolve is
                    // replaced by the other one, which both joins then test.
                    if (string.IsNullOrEmpty(HeaderTableNameClientes)) HeaderTableNameClientes = HeaderTableNameProveedore;
                    if (string.IsNullOrEmpty(HeaderTableNameProveedore)) HeaderTableNameProveedore = HeaderTableNameClientes;
                    // Requiring A.NUM_DOC > 0 keeps rows that are already deleted from being
                    // negated back to positive.
                    SqlHelper.ExecuteDatatable(string.Format("UPDATE A SET A.NUM_DOC = A.NUM_DOC * -1 from {0} A left join {1} c on A.rfc = c.rfc AND (C.NUM_DOC > 0)  LEFT JOIN {2} P ON A.RFC = P.RFC AND (P.NUM_DOC > 0) where(c.rfc is null) AND(P.RFC IS NULL) AND (A.NUM_DOC > 0) ", HeaderTableName, HeaderTableNameClientes, HeaderTableNameProveedore), ConnectionString, 999);
                    return 1;
                }
                // Returns 0 when neither eClient nor eSupplier resolves; in that case no statement
                // runs.
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("DeleteRFC: {0}", ex.Message));
            }

        }

        /// <summary>
        /// Document origin
        /// </summary>
        public enum OriginType
        {
            /// <summary>
            /// All
            /// </summary>
            All,
            /// <summary>
            /// Suppliers
            /// </summary>
            Suppliers,
            /// <summary>
            /// Clients
            /// </summary>
            Clients
        }
    }
}
