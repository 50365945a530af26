/*
 * Reads and maintains the RFCArticulo69B eBook book, a list of RFCs with presumption, disproval
 * and definitive dates, and matches those RFCs against invoice tables. Nearly every method first
 * resolves the book's physical header table through CLS_MAESTRA.GetHeaderTableName and skips its
 * SQL when that name comes back empty. Each method then builds T-SQL text and runs it through
 * SqlHelper or SqlClient. Records are soft-deleted by negating NUM_DOC, and the reads here filter
 * on num_doc>0 to hide those rows. String values are spliced into the SQL after EscapeSql doubles
 * their quotes. The HeaderTableName field and ConnectionString are shared by the methods, and each
 * call reassigns the field before using it.
 */
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text;

        

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69 {


    /// <summary>
    /// Holds no cached data between calls except ConnectionString and the two header-table fields,
    /// and the methods that use those fields overwrite them at their start, so their values reflect
    /// only the most recent call on the instance.
    /// </summary>
    public class CLS_Articulo69BDAL {

        /// <summary>
        /// Book name that CLS_MAESTRA resolves to the header table behind every CRUD and list
        /// method; Insert and Update pass this name, not the resolved table, to Functions.
        /// </summary>
        public const string BookName = "RFCArticulo69B";
        /// <summary>
        /// Holds the same text as BookName, so a lookup by either constant resolves to the same
        /// header table.
        /// </summary>
        public const string BookName2 = "RFCArticulo69B";
        /// <summary>
        /// Book whose header table is joined in steps 3 and 5 of the script built by
        /// GetRelatedInvoicesCallBack.
        /// </summary>
        public const string BookNamegMaestra = "gMaestra";
        

        /// <summary>
        /// Used by most methods for both the CLS_MAESTRA lookup and the SQL run. GetRelatedInvoices
        /// and GetRelatedInvoicesCallBack run their SQL with CONFIG.SystemConnectionString instead,
        /// and GetListaRFCSucursales uses its own argument.
        /// </summary>
        public string ConnectionString { get; set; }
        /// <summary>
        /// Reassigned by Insert, Update, Delete, the list methods, ValidarRFC and the boletinados
        /// methods just before use. GetEntityObject(int) and CambiarEstatusInvestigacion declare a
        /// local of the same name that hides this field.
        /// </summary>
        private string HeaderTableName = string.Empty;
        /// <summary>
        /// Set only by GetRelatedInvoicesCallBack, which splices it unquoted into its script; it
        /// must therefore be a bare table name.
        /// </summary>
        private string HeaderTableNamegMaestra = string.Empty;

        /// <summary>
        /// Copies the system connection string only when it is non-empty. Otherwise
        /// ConnectionString stays null until a caller assigns it, and every method that relies on
        /// it then works with a null connection string.
        /// </summary>
        public CLS_Articulo69BDAL() {
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString)) {
                this.ConnectionString = CONFIG.SystemConnectionString;

            }
        }

        /// <summary>
        /// Doubles each single quote so the value can sit inside a '...' literal; for example AB'C
        /// becomes AB''C. A null input is returned as null, and string.Format then renders it as
        /// nothing between the quotes.
        /// </summary>
        private static string EscapeSql(string value) {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Obtiene la lista de proveedores guardados en el libro eBook suppliers
        /// </summary>
        /// <returns></returns>
        public List<CLS_SupplierInfo> GetSuppliers() {
            // Delegates to CLS_SupplierDAO. Any failure is rethrown as a plain Exception that
            // carries only the prefixed message.
            try {
                CLS_SupplierDAO obj = new CLS_SupplierDAO();
                return obj.GetEntityObjects();
            }
            catch (Exception ex) {
                throw new Exception(string.Format("CLS_Articulo69DAL.GetSuppliers: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene las facturas relacionadas a los RFC de la tabla recibida
        /// </summary>
        /// <param name="DtArticulo69">Tabla con la columna RFC</param>
        public DataTable GetRelatedInvoices(DataTable DtArticulo69) {
            // Both WHERE fragments are built from the same RFC list, one for the supplier half and
            // one for the client half of the UNION.
            string RFCPROVEEDORWHERE = string.Empty;
            string RFCSCLIENTESWHERE = string.Empty;
            DataTable Dt = null;

            try {
                // With a null or empty table no SQL runs, Dt stays null, and the method returns
                // null.
                if(DtArticulo69 != null && DtArticulo69.Rows.Count > 0) {
                    StringBuilder SQL = new StringBuilder();
                    RFCPROVEEDORWHERE = "and RFCEmisorSAT in (";
                    
                    // Every row must have an RFC column. Each value is escaped and quoted, and a
                    // comma is appended after it.
                    foreach(DataRow row in DtArticulo69.Rows) {
                        RFCPROVEEDORWHERE += string.Format("'{0}',", EscapeSql(row["RFC"].ToString()));
                    }
                    // Drops the trailing comma and closes the list. For RFCs AAA and BBB the text
                    // "and RFCEmisorSAT in ('AAA','BBB'," becomes "and RFCEmisorSAT in
                    // ('AAA','BBB')".
                    RFCPROVEEDORWHERE = RFCPROVEEDORWHERE.Substring(0, RFCPROVEEDORWHERE.Length - 1) + ")";
                    // Reuses the supplier filter for the client half by swapping only the column
                    // name, so both halves always test the same RFC set.
                    RFCSCLIENTESWHERE = RFCPROVEEDORWHERE.Replace("RFCEmisorSAT", "RFCReceptorSAT");

                    // The supplier half matches on the issuer RFC and aliases it to RFC, so both
                    // halves expose one common RFC column.
                    SQL.AppendLine("select NUM_DOC, SerieSAT, FolioSAT, FechaFacturacionSAT, FechaTimbradoSAT, RFCEmisorSAT as RFC, RazonSocialEmisorSAT,UUIDSAT,");
                    SQL.AppendLine("DescuentoSAT,");
                    // Converts totals to signed MXN. An 'ingreso' keeps its sign and any other
                    // type is negated, and a non-MXN amount with a non-zero exchange rate is
                    // multiplied by that rate. For example, a non-ingreso of 100 at rate 17 gives
                    // -1700, an ingreso of 100 MXN gives 100, and a null rate leaves the raw
                    // total.
                    SQL.AppendLine("case when TipoComprobanteSAT='ingreso' then case when MonedaSAT='MXN' or isnull(TipoCambioSAT,0)=0 then TotalSAT else TotalSAT * TipoCambioSAT end  else case when MonedaSAT='MXN'or isnull(TipoCambioSAT,0)=0 then TotalSAT * -1 else TotalSAT * TipoCambioSAT * -1 end end as TotalSAT,");
                    // Every row gets Marcar as a false bit, and OrigenSAT is exposed under the
                    // name Origen.
                    SQL.AppendLine("MonedaSAT,VersionSAT,FormaDePagoSAT,MetodoDePagoSAT, cast((0) as bit) as Marcar,OrigenSAT AS Origen");
                    SQL.AppendLine("from gMaestraSAT ");
                    SQL.AppendLine(string.Format("where NUM_DOC > 0 and OrigenSAT = 'Proveedores' {0}", RFCPROVEEDORWHERE));
                    // UNION ALL keeps every row from both halves; the halves cannot overlap
                    // because each filters on a different OrigenSAT value.
                    SQL.AppendLine("union all");
                    // The client half matches on the receiver RFC under the same RFC alias. Its
                    // name column is the receiver's, but it takes the first half's column name in
                    // the result.
                    SQL.AppendLine("select NUM_DOC, SerieSAT, FolioSAT, FechaFacturacionSAT, FechaTimbradoSAT, RFCReceptorSAT as RFC, RazonSocialReceptorSAT,UUIDSAT, ");
                    SQL.AppendLine("DescuentoSAT,");
                    SQL.AppendLine("case when TipoComprobanteSAT='ingreso' then case when MonedaSAT='MXN' or isnull(TipoCambioSAT,0)=0 then TotalSAT else TotalSAT * TipoCambioSAT end  else case when MonedaSAT='MXN'or isnull(TipoCambioSAT,0)=0 then TotalSAT * -1 else TotalSAT * TipoCambioSAT * -1 end end as TotalSAT,");
                    SQL.AppendLine("MonedaSAT,VersionSAT,FormaDePagoSAT,MetodoDePagoSAT, cast((0) as bit) as Marcar,OrigenSAT AS Origen");
                    SQL.AppendLine("from gMaestraSAT");
                    // The OrigenSAT filter keeps supplier invoices out of the client half, even
                    // when the same RFC appears on both sides of an invoice.
                    SQL.AppendLine(string.Format("where NUM_DOC > 0 and OrigenSAT = 'Clientes' {0}", RFCSCLIENTESWHERE));



                    // Connects with CONFIG.SystemConnectionString rather than the ConnectionString
                    // property. The using blocks dispose the connection, command and adapter even
                    // if Fill throws.
                    using (SqlConnection conn = new SqlConnection(CONFIG.SystemConnectionString)) {
                        using(SqlCommand cmd = new SqlCommand(SQL.ToString(), conn)) {
                            using(SqlDataAdapter adapter = new SqlDataAdapter(cmd)) {
                                Dt = new DataTable();
                                conn.Open();
                                // Fill loads the single result set produced by the UNION ALL into
                                // the new table.
                                adapter.Fill(Dt);
                                conn.Close();
                            }
                        }
                    }
                }
                // Dt is still null here when the input table was null or empty.
                return Dt;
            }
            catch (Exception ex) {
                // The original exception is not kept; only its message travels on with the method
                // prefix.
                throw new Exception(string.Format("CLS_Articulo69DAL.GetRelatedInvoices: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene las facturas de auditanet y guardata relacionadas a los RFC del artículo 69
        /// </summary>
        /// <param name="CurrentArticle">Artículo actual</param>
        public DataTable GetRelatedInvoicesCallBack(int CurrentArticle) {
            // Runs one multi-step batch that joins the live RFCArticulo69B RFCs against two
            // invoice sources and returns one row per invoice.
            string RFCWHERE = string.Empty;
            string ArchSATClienteWHERE = "";
            string ArchSATProveedorWHERE = "";
            string TableName = string.Empty;
            DataTable Dt = null;

            try {
                StringBuilder SQL = new StringBuilder();
                CLS_MAESTRA maestra = new CLS_MAESTRA {
                    ConnectionString = ConnectionString
                };
                // The resolved gMaestra table name is concatenated into steps 3 and 5 without any
                // check. An empty result therefore leaves those statements without a table name.
                this.HeaderTableNamegMaestra = maestra.GetHeaderTableName(BookNamegMaestra);
                // Both branches of the conditional call GetHeaderTableName with BookName2. The
                // script below reads RFCArticulo69B by its literal name and does not use
                // TableName.
                TableName = CurrentArticle == 0 ? maestra.GetHeaderTableName(BookName2) : maestra.GetHeaderTableName(BookName2);
                SQL.AppendLine("");
                SQL.AppendLine("--Paso 1.Poner en tablas temporales a todos los rfcs encotrados en el artículo 69");
                // Splits the live book RFCs by Origen, because supplier RFCs are matched on the
                // issuer side and client RFCs on the receiver side.
                SQL.AppendLine("select rfc into #rfcsproveedores from RFCArticulo69B where num_doc>0 and Origen = 'Proveedores'");
                SQL.AppendLine("select rfc into #rfcsclientes from RFCArticulo69B where num_doc>0 and Origen = 'Clientes'");

                SQL.AppendLine("--Paso 2.Poner en una tabla temporal los num_docs de las facturas de auditanet relacionadas a los rfcs encontrados");
                // Produces one row per matching invoice, so an RFC with three supplier invoices
                // contributes three NUM_DOC rows.
                SQL.AppendLine("select r.RFC, GMS.NUM_DOC into #fact_auditanet from #rfcsproveedores r inner join gMaestraSAT GMS on r.RFC = GMS.RFCEmisorSAT where GMS.NUM_DOC>0 and GMS.OrigenSAT='Proveedores'");
                // Client matches are appended to the same temp table, keyed on the receiver RFC
                // and OrigenSAT='Clientes'.
                SQL.AppendLine("insert into #fact_auditanet select r.RFC, GMS.NUM_DOC from #rfcsclientes r inner join gMaestraSAT GMS on r.RFC = GMS.RFCReceptorSAT where GMS.NUM_DOC>0 and GMS.OrigenSAT='Clientes'");

                SQL.AppendLine("--Paso 3.Poner en una tabla temporal los num_docs de las facturas de guardata relacionadas a los rfcs encontrados");
                // Repeats the issuer/receiver matching against the gMaestra header table, whose
                // columns have no SAT suffix.
                SQL.AppendLine("select r.RFC, GM.NUM_DOC into #fact_guardata from #rfcsproveedores r inner join " + this.HeaderTableNamegMaestra + " GM on r.RFC = GM.RFCEmisor where GM.NUM_DOC>0 and GM.Origen='Proveedores'");
                SQL.AppendLine("insert into #fact_guardata select r.RFC, GM.NUM_DOC from #rfcsclientes r inner join " + this.HeaderTableNamegMaestra + " GM on r.RFC = GM.RFCReceptor where GM.NUM_DOC>0 and GM.Origen='Clientes'");

                SQL.AppendLine("--Paso 4.Guardar en una tabla temporal todos los datos de las facturas encontradas en auditanet");
                // Tags each row with constant flags that show which source it came from. The RFC
                // comes from the temp table, so a client match reports the receiver RFC in this
                // column.
                SQL.AppendLine("select cast((1) as bit) as IsAuditaNet, cast((0) as bit) as IsGuardata, GMS.NUM_DOC, SerieSAT, FolioSAT, FechaFacturacionSAT, FechaTimbradoSAT, fa.RFC as RFC, RazonSocialEmisorSAT,UUIDSAT,DescuentoSAT,");
                // Applies the same signed-MXN rule as GetRelatedInvoices: non-ingreso totals are
                // negated and foreign amounts with a non-zero rate are converted.
                SQL.AppendLine("case when TipoComprobanteSAT = 'ingreso' then case when MonedaSAT = 'MXN' or isnull(TipoCambioSAT,0)= 0 then TotalSAT else TotalSAT* TipoCambioSAT end  else case when MonedaSAT = 'MXN'or isnull(TipoCambioSAT,0)= 0 then TotalSAT *-1 else TotalSAT* TipoCambioSAT *-1 end end as TotalSAT,");
                SQL.AppendLine("MonedaSAT,VersionSAT,FormaDePagoSAT,MetodoDePagoSAT, cast((0) as bit) as Marcar,OrigenSAT AS Origen");
                SQL.AppendLine("into #auditanet");
                SQL.AppendLine("from #fact_auditanet fa inner join gMaestraSAT GMS on fa.NUM_DOC = GMS.NUM_DOC");

                SQL.AppendLine("--Paso 5.Guardar en una tabla temporal todos los datos de las facturas encontradas en guardata");
                // Aliases the gMaestra columns to the SAT-style names in the same order and count
                // as the step-4 select. This alignment is required because step 6 inserts g.* by
                // position.
                SQL.AppendLine("select cast((0) as bit) as IsAuditaNet, cast((1) as bit) as IsGuardata, GM.NUM_DOC, Serie as SerieSAT, Folio as FolioSAT, FechaFacturacion as FechaFacturacionSAT, FechaTimbrado as FechaTimbradoSAT, fg.RFC as RFC, RazonSocialReceptor as RazonSocialReceptorSAT,UUID as UUIDSAT, Descuento as DescuentoSAT,");
                // Applies the signed-MXN rule to this table's own Total, Moneda and TipoCambio
                // columns.
                SQL.AppendLine("case when TipoComprobante = 'ingreso' then case when Moneda = 'MXN' or isnull(TipoCambio,0)= 0 then Total else Total* TipoCambio end  else case when Moneda = 'MXN'or isnull(TipoCambio,0)= 0 then Total *-1 else Total* TipoCambio *-1 end end as TotalSAT,");
                SQL.AppendLine("Moneda, Version, FormaDePago, MetodoDePago, cast((0) as bit) as Marcar, GM.Origen AS Origen");
                SQL.AppendLine("into #guardata");
                SQL.AppendLine("from #fact_guardata fg inner join " + this.HeaderTableNamegMaestra + " GM on fg.num_doc = GM.num_doc");

                SQL.AppendLine("--Paso 6.Agregar a la tabla temporal de auditanet, los datos de las facturas que se encuentran solo en guardata");
                // Anti-join on UUID. A gMaestra invoice whose UUIDSAT already exists in #auditanet
                // is dropped, and one found only in gMaestra is appended. For example, a UUID
                // present in both sources appears once, from the SAT table.
                SQL.AppendLine("insert into #auditanet select g.* from #guardata g left outer join #auditanet a  on g.UUIDSAT = a.UUIDSAT where a.UUIDSAT is null");

                SQL.AppendLine("--Paso 7.Obtener todos los datos de la tabla temporal #auditanet");
                // This is the only statement in the batch that returns rows; the SELECT INTO and
                // INSERT steps do not produce result sets.
                SQL.AppendLine("select *from #auditanet\t--2057835");

                SQL.AppendLine("--Paso 8.Eliminar las tablas temporales");
                // The temp tables are dropped after the final select.
                SQL.AppendLine("drop table #rfcsproveedores");
                SQL.AppendLine("drop table #rfcsclientes");
                SQL.AppendLine("drop table #fact_auditanet");
                SQL.AppendLine("drop table #fact_guardata");
                SQL.AppendLine("drop table #auditanet");
                SQL.AppendLine("drop table #guardata");



                // The whole script runs as one command, so the temp tables from step 1 remain
                // visible to every later step in the same session.
                Dt = SqlHelper.ExecuteDatatable(SQL.ToString(), CONFIG.SystemConnectionString, 999);
                
                return Dt;
            }
            catch (Exception ex) {
                throw new Exception(string.Format("CLS_Articulo69DAL.GetRelatedInvoices: {0}", ex.Message));
            }
        }


        #region "Operaciones CRUD"

        /// <summary>
        /// Maps one row onto CLS_Articulo69BInfo. The row must contain every column read here, or
        /// the indexer throws and the message is rethrown. A DBNull value leaves the property at
        /// its default.
        /// </summary>
        public CLS_Articulo69BInfo GetEntityObject(DataRow row) {
            CLS_Articulo69BInfo Articulo69Info = new CLS_Articulo69BInfo();
            try {
                // NUM_DOC becomes the entity Id, which Update(CLS_Articulo69BInfo) later passes
                // back as the record key.
                if (row["NUM_DOC"] != System.DBNull.Value) Articulo69Info.Id = Convert.ToInt32(row["NUM_DOC"]);
                if (row["RFC"] != System.DBNull.Value) Articulo69Info.RFC = row["RFC"].ToString();
                if (row["RazonSocial"] != System.DBNull.Value) Articulo69Info.RazonSocial = row["RazonSocial"].ToString();
                // A direct cast, so the column must already hold a bool, as a bit column does; any
                // other stored type throws InvalidCastException.
                if (row["IsArticulo69"] != System.DBNull.Value) Articulo69Info.IsArticulo69 = (bool)row["IsArticulo69"];
                if (row["Tipo"] != System.DBNull.Value) Articulo69Info.Tipo = row["Tipo"].ToString();
                if (row["InfoSATPresunto"] != System.DBNull.Value) Articulo69Info.InfoSATPresunto = row["InfoSATPresunto"].ToString();
                if (row["InfoDOFPresunto"] != System.DBNull.Value) Articulo69Info.InfoDOFPresunto = row["InfoDOFPresunto"].ToString();
                if (row["InfoDesvirtuaron"] != System.DBNull.Value) Articulo69Info.InfoDesvirtuaron = row["InfoDesvirtuaron"].ToString();
                if (row["InfoDefinitivo"] != System.DBNull.Value) Articulo69Info.InfoDefinitivo = row["InfoDefinitivo"].ToString();
                // Each date has three outcomes: DBNull leaves the property untouched, a value
                // whose text is empty becomes DateTime.MinValue, and anything else goes through
                // Convert.ToDateTime, which parses strings with the current culture.
                if (row["FechaSATPresunto"] != System.DBNull.Value) if (!string.IsNullOrEmpty(row["FechaSATPresunto"].ToString())) { Articulo69Info.FechaSATPresunto = Convert.ToDateTime(row["FechaSATPresunto"]); } else { Articulo69Info.FechaSATPresunto = DateTime.MinValue; }
                if (row["FechaDOFPresunto"] != System.DBNull.Value) if (!string.IsNullOrEmpty(row["FechaDOFPresunto"].ToString())) { Articulo69Info.FechaDOFPresunto = Convert.ToDateTime(row["FechaDOFPresunto"]); } else { Articulo69Info.FechaDOFPresunto = DateTime.MinValue; }
                if (row["FechaSATDesvirtuaron"] != System.DBNull.Value) if (!string.IsNullOrEmpty(row["FechaSATDesvirtuaron"].ToString())) { Articulo69Info.FechaSATDesvirtuaron = Convert.ToDateTime(row["FechaSATDesvirtuaron"]); } else { Articulo69Info.FechaSATDesvirtuaron = DateTime.MinValue; }
                if (row["FechaDOFDesvirtuaron"] != System.DBNull.Value) if (!string.IsNullOrEmpty(row["FechaDOFDesvirtuaron"].ToString())) { Articulo69Info.FechaDOFDesvirtuaron = Convert.ToDateTime(row["FechaDOFDesvirtuaron"]); } else { Articulo69Info.FechaDOFDesvirtuaron = DateTime.MinValue; }
                if (row["FechaSATDefinitivo"] != System.DBNull.Value) if (!string.IsNullOrEmpty(row["FechaSATDefinitivo"].ToString())) { Articulo69Info.FechaSATDefinitivo = Convert.ToDateTime(row["FechaSATDefinitivo"]); } else { Articulo69Info.FechaSATDefinitivo = DateTime.MinValue; }
                if (row["FechaDOFDefinitivo"] != System.DBNull.Value) if (!string.IsNullOrEmpty(row["FechaDOFDefinitivo"].ToString())) { Articulo69Info.FechaDOFDefinitivo = Convert.ToDateTime(row["FechaDOFDefinitivo"]); } else { Articulo69Info.FechaDOFDefinitivo = DateTime.MinValue; }
                if (row["EstatusInvestigacion"] != System.DBNull.Value) Articulo69Info.EstatusInvestigacion = row["EstatusInvestigacion"].ToString();
                if (row["Origen"] != System.DBNull.Value) Articulo69Info.Origen = row["Origen"].ToString();
                return Articulo69Info;
            }
            catch (Exception ex) {
                // Only the message survives the rethrow.
                throw new Exception(ex.Message);
            }

        }

        /// <summary>
        /// Loads a single live record by NUM_DOC. It returns null when the book does not resolve or
        /// no row matches.
        /// </summary>
        public CLS_Articulo69BInfo GetEntityObject(int id) {
            try {
                CLS_Articulo69BInfo Articulo69Info = new CLS_Articulo69BInfo();
                CLS_MAESTRA maestra = new CLS_MAESTRA {
                    ConnectionString = ConnectionString
                };
                // This local hides the HeaderTableName field, so this overload leaves the field
                // unchanged.
                string HeaderTableName = maestra.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(HeaderTableName)) {

                    // The id is an int, so it is formatted directly without quotes; for id 15 the
                    // filter reads num_doc ={15} after formatting, that is num_doc =15. The
                    // num_doc >0 test means a soft-deleted record cannot be loaded back by its
                    // original id.
                    string sql = string.Format("select * from {0} where (num_doc >0) and (num_doc ={1})", HeaderTableName, id);
                    DataTable dt = SqlHelper.ExecuteDatatable(sql, ConnectionString);

                    if (dt != null && dt.Rows.Count > 0) {
                        // Only the first row is mapped, even if the table returned more than one.
                        return this.GetEntityObject(dt.Rows[0]);
                    } else {
                        return null;
                    }
                } else {
                    return null;
                }
            }
            catch (Exception ex) {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Inserta un registro en el libro RFCArticulo69B
        /// </summary>
        /// <param name="Articulo69Info"></param>
        /// <returns></returns>
        public int Insert(CLS_Articulo69BInfo Articulo69Info) {
            // Sends every column as text, tagged with a field type, to Functions.InsertinBook. It
            // returns that call's result, or 0 when the entity is null or the book does not
            // resolve.
            try {
                if (Articulo69Info != null) {
                    List<CLS_FieldValues> header_fields = new List<CLS_FieldValues>();

                    header_fields.Add(new CLS_FieldValues("RFC", Articulo69Info.RFC,  ModEnums.FieldType.Text));
                    // RazonSocial must be non-null, because ToString is called on it and a null
                    // would throw NullReferenceException before anything is written.
                    header_fields.Add(new CLS_FieldValues("RazonSocial", Articulo69Info.RazonSocial.ToString(), ModEnums.FieldType.Text));
                    // The flag is sent as the text "1" or "0" with a Bool field type.
                    header_fields.Add(new CLS_FieldValues("IsArticulo69", Convert.ToBoolean(Articulo69Info.IsArticulo69) ? 1.ToString() : 0.ToString(), ModEnums.FieldType.Bool));
                    header_fields.Add(new CLS_FieldValues("Tipo", Articulo69Info.Tipo, ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("InfoSATPresunto", Articulo69Info.InfoSATPresunto, ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("InfoDOFPresunto", Articulo69Info.InfoDOFPresunto, ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("InfoDesvirtuaron", Articulo69Info.InfoDesvirtuaron, ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("InfoDefinitivo", Articulo69Info.InfoDefinitivo, ModEnums.FieldType.Text));
                    // Dates go out through DateTime.ToString, which uses the current culture. An
                    // unset date is sent as the text of DateTime.MinValue rather than as an empty
                    // value.
                    header_fields.Add(new CLS_FieldValues("FechaSATPresunto", Articulo69Info.FechaSATPresunto.ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaDOFPresunto", Articulo69Info.FechaDOFPresunto.ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaSATDesvirtuaron", Articulo69Info.FechaSATDesvirtuaron.ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaDOFDesvirtuaron", Articulo69Info.FechaDOFDesvirtuaron.ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaSATDefinitivo", Articulo69Info.FechaSATDefinitivo.ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaDOFDefinitivo", Articulo69Info.FechaDOFDefinitivo.ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("EstatusInvestigacion", Articulo69Info.EstatusInvestigacion, ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("Origen", Articulo69Info.Origen, ModEnums.FieldType.Text));
                    CLS_MAESTRA maestra = new CLS_MAESTRA {
                        ConnectionString = ConnectionString
                    };
                    // The resolved table name only decides whether the insert runs; InsertinBook
                    // receives the book name.
                    HeaderTableName = maestra.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(HeaderTableName)) {
                        return Functions.InsertinBook(BookName, header_fields, null, ConnectionString);
                    }
                }
            }
            catch (Exception ex) {
                throw new Exception(ex.Message);
            }
            // Reached when the entity is null or the book does not resolve.
            return 0;
        }

        /// <summary>
        /// Inserta un registro en el libro RFCArticulo69B usando un datarow
        /// </summary>
        /// <param name="nRow"></param>
        /// <returns></returns>
        public int Insert(DataRow nRow) {
            // Builds the same field list from a DataRow with the same column names. A DBNull text
            // column becomes an empty string, but DBNull in IsArticulo69 makes Convert.ToBoolean
            // throw InvalidCastException.
            try {
                if (nRow != null) {
                    List<CLS_FieldValues> header_fields = new List<CLS_FieldValues>();

                    header_fields.Add(new CLS_FieldValues("RFC", nRow["RFC"].ToString(), ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("RazonSocial", nRow["RazonSocial"].ToString(), ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("IsArticulo69", Convert.ToBoolean(nRow["IsArticulo69"]) ? 1.ToString() : 0.ToString(), ModEnums.FieldType.Bool));
                    header_fields.Add(new CLS_FieldValues("Tipo", nRow["Tipo"].ToString(), ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("InfoSATPresunto", nRow["InfoSATPresunto"].ToString(), ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("InfoDOFPresunto", nRow["InfoDOFPresunto"].ToString(), ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("InfoDesvirtuaron", nRow["InfoDesvirtuaron"].ToString(), ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("InfoDefinitivo", nRow["InfoDefinitivo"].ToString(), ModEnums.FieldType.Text));
                    // Dates are sent as the cell's text, so the format is whatever the column
                    // type's ToString produces.
                    header_fields.Add(new CLS_FieldValues("FechaSATPresunto", nRow["FechaSATPresunto"].ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaDOFPresunto", nRow["FechaDOFPresunto"].ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaSATDesvirtuaron", nRow["FechaSATDesvirtuaron"].ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaDOFDesvirtuaron", nRow["FechaDOFDesvirtuaron"].ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaSATDefinitivo", nRow["FechaSATDefinitivo"].ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaDOFDefinitivo", nRow["FechaDOFDefinitivo"].ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("EstatusInvestigacion", nRow["EstatusInvestigacion"].ToString(), ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("Origen", nRow["Origen"].ToString(), ModEnums.FieldType.Text));


                    CLS_MAESTRA maestra = new CLS_MAESTRA {
                        ConnectionString = ConnectionString
                    };
                    // As in the entity overload, the table name gates the call and is not passed
                    // on.
                    HeaderTableName = maestra.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(HeaderTableName)) {
                        return Functions.InsertinBook(BookName, header_fields, null, ConnectionString);
                    }
                }
            }
            catch (Exception ex) {
                throw new Exception(ex.Message);
            }
            // Reached when the row is null or the book does not resolve.
            return 0;
        }

        /// <summary>
        /// Actualiza un registro del libro RFCArticulo69B
        /// </summary>
        /// <param name="Articulo69Info"></param>
        /// <returns>El código de la tabla del libro</returns>
        public int Update(CLS_Articulo69BInfo Articulo69Info) {
            // Builds the same field list as Insert and updates the record whose key is
            // Articulo69Info.Id. It returns int.MinValue when the entity is null or the book does
            // not resolve.
            try {
                if (Articulo69Info != null) {
                    List<CLS_FieldValues> header_fields = new List<CLS_FieldValues>();

                    header_fields.Add(new CLS_FieldValues("RFC", Articulo69Info.RFC, ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("RazonSocial", Articulo69Info.RazonSocial.ToString(), ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("IsArticulo69", Convert.ToBoolean(Articulo69Info.IsArticulo69) ? 1.ToString() : 0.ToString(), ModEnums.FieldType.Bool));
                    header_fields.Add(new CLS_FieldValues("Tipo", Articulo69Info.Tipo, ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("InfoSATPresunto", Articulo69Info.InfoSATPresunto, ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("InfoDOFPresunto", Articulo69Info.InfoDOFPresunto, ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("InfoDesvirtuaron", Articulo69Info.InfoDesvirtuaron, ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("InfoDefinitivo", Articulo69Info.InfoDefinitivo, ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("FechaSATPresunto", Articulo69Info.FechaSATPresunto.ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaDOFPresunto", Articulo69Info.FechaDOFPresunto.ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaSATDesvirtuaron", Articulo69Info.FechaSATDesvirtuaron.ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaDOFDesvirtuaron", Articulo69Info.FechaDOFDesvirtuaron.ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaSATDefinitivo", Articulo69Info.FechaSATDefinitivo.ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaDOFDefinitivo", Articulo69Info.FechaDOFDefinitivo.ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("EstatusInvestigacion", Articulo69Info.EstatusInvestigacion, ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("Origen", Articulo69Info.Origen, ModEnums.FieldType.Text));

                    CLS_MAESTRA maestra = new CLS_MAESTRA {
                        ConnectionString = ConnectionString
                    };
                    HeaderTableName = maestra.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(HeaderTableName)) {
                        // Id must hold the record's NUM_DOC, as GetEntityObject fills it, or a
                        // different record is targeted.
                        return Functions.UpdateinBook(BookName, header_fields, null, Articulo69Info.Id, ConnectionString);
                    }

                }

                // int.MinValue signals that nothing was attempted, which is distinct from a result
                // returned by UpdateinBook.
                return int.MinValue;
            }
            catch (Exception ex) {
                throw new Exception(ex.Message);
            }
        }


        /// <summary>
        /// Actualiza un registro del libro RFCArticulo69B usando un datarow
        /// </summary>
        /// <param name="nRow"></param>
        /// <returns>El código de la tabla del libro</returns>
        public int Update(DataRow nRow) {
            // Same update driven by a DataRow. The key is read from an ID column, which matches
            // the alias that the GetListaRFC selects give num_doc.
            try {
                if (nRow != null) {
                    List<CLS_FieldValues> header_fields = new List<CLS_FieldValues>();


                    header_fields.Add(new CLS_FieldValues("RFC", nRow["RFC"].ToString(), ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("RazonSocial", nRow["RazonSocial"].ToString(), ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("IsArticulo69", Convert.ToBoolean(nRow["IsArticulo69"]) ? 1.ToString() : 0.ToString(), ModEnums.FieldType.Bool));
                    header_fields.Add(new CLS_FieldValues("Tipo", nRow["Tipo"].ToString(), ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("InfoSATPresunto", nRow["InfoSATPresunto"].ToString(), ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("InfoDOFPresunto", nRow["InfoDOFPresunto"].ToString(), ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("InfoDesvirtuaron", nRow["InfoDesvirtuaron"].ToString(), ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("InfoDefinitivo", nRow["InfoDefinitivo"].ToString(), ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("FechaSATPresunto", nRow["FechaSATPresunto"].ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaDOFPresunto", nRow["FechaDOFPresunto"].ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaSATDesvirtuaron", nRow["FechaSATDesvirtuaron"].ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaDOFDesvirtuaron", nRow["FechaDOFDesvirtuaron"].ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaSATDefinitivo", nRow["FechaSATDefinitivo"].ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("FechaDOFDefinitivo", nRow["FechaDOFDefinitivo"].ToString(), ModEnums.FieldType.Date));
                    header_fields.Add(new CLS_FieldValues("EstatusInvestigacion", nRow["EstatusInvestigacion"].ToString(), ModEnums.FieldType.Text));
                    header_fields.Add(new CLS_FieldValues("Origen", nRow["Origen"].ToString(), ModEnums.FieldType.Text));

                    CLS_MAESTRA maestra = new CLS_MAESTRA {
                        ConnectionString = ConnectionString 
                    };
                    HeaderTableName = maestra.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(HeaderTableName)) {
                        // Convert.ToInt32 throws if ID is DBNull or not numeric, and the catch
                        // rethrows it as a plain Exception.
                        return Functions.UpdateinBook(BookName, header_fields, null, Convert.ToInt32(nRow["ID"]), ConnectionString);
                    }

                }

                return int.MinValue;
            }
            catch (Exception ex) {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Elimina lógicamente un registro del libro RFCArticulo69B
        /// </summary>        
        /// <param name="id">NUM_DOC del registro</param>        
        /// <returns>El resultado de la actualización o int.MinValue si no existe el libro</returns>
        public int Delete(int id) {
            // Soft delete: the row keeps its data but NUM_DOC becomes negative, so all the
            // num_doc>0 reads in this class skip it.
            try {
                CLS_MAESTRA maestra = new CLS_MAESTRA {
                    ConnectionString = ConnectionString
                };
                HeaderTableName = maestra.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(HeaderTableName)) {
                    // For id 42 the row becomes -42, and @@ROWCOUNT gives 1; a second call with 42
                    // matches nothing and gives 0. Calling with -42 matches the deleted row and
                    // flips it back to 42.
                    string sql = string.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}; SELECT @@ROWCOUNT;", HeaderTableName, id);
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(sql, ConnectionString));
                }

                // int.MinValue means the book did not resolve, which callers can tell apart from 0
                // rows affected.
                return int.MinValue;
            }
            catch (Exception ex) {
                throw new Exception(ex.Message);
            }

        }

        #endregion

        /// <summary>
        /// Returns one row per distinct live RFC, taken from that RFC's newest record by FHA_ALTA,
        /// plus an attachment flag from the Digitalizador_Articulo69 book.
        /// </summary>
        public DataTable GetListaRFC() {
            DataTable Dt = new DataTable();

            StringBuilder SQL = new StringBuilder();
            try {
                CLS_MAESTRA maestra = new CLS_MAESTRA {
                    ConnectionString = ConnectionString
                };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                // Only HeaderTableName is checked before the script runs; HeaderTableNameD is
                // spliced in as returned.
                string HeaderTableNameD = maestra.GetHeaderTableName("Digitalizador_Articulo69");


                if (!string.IsNullOrEmpty(HeaderTableName)) {
                    // #DocDi holds one row per attachment record with TipoArticulo = 1, so an RFC
                    // with several attachments appears several times. The top 1 in the loop keeps
                    // that from multiplying the output.
                    SQL.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    SQL.AppendLine(string.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =1", HeaderTableNameD));
                    // The date columns are held as nvarchar here and only cast to date in the
                    // final select.
                    SQL.AppendLine("create table #Articulo69B (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),InfoSATpresunto nvarchar(2000),InfoDOFpresunto nvarchar(2000),InfoDesvirtuaron nvarchar(2000),InfoDefinitivo nvarchar(100),FechaSATpresunto nvarchar(100),FechaDOFpresunto nvarchar(100),FechaSATdesvirtuaron nvarchar(100),FechaDOFdesvirtuaron nvarchar(100),FechaSATdefinitivo nvarchar(100),FechaDOFdefinitivo nvarchar(100),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");
                    SQL.AppendLine("declare @ID int");
                    SQL.AppendLine("declare @RFC nvarchar(30)");
                    SQL.AppendLine("set @ID =0");
                    SQL.AppendLine("set @RFC =''");
                    // The cursor walks the distinct live RFCs, and each fetch adds exactly one row
                    // to #Articulo69B.
                    SQL.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    SQL.AppendLine(string.Format("SELECT distinct rfc from {0} where num_doc>0 ", HeaderTableName));
                    
                    SQL.AppendLine("OPEN #ListaNegra  ");
                    SQL.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    SQL.AppendLine("INTO @RFC");
                    SQL.AppendLine("WHILE @@FETCH_STATUS = 0  ");

                    SQL.AppendLine("BEGIN  ");

                    SQL.AppendLine("insert into #Articulo69B ");
                    // top 1 with ORDER BY FHA_ALTA desc picks the newest live record for the RFC.
                    // Marcar is inserted as 0, and Adjuntos is NULL when the left join finds no
                    // attachment.
                    SQL.AppendLine("select top 1 A69B.num_doc,A69B.rfc,A69B.RazonSocial,A69B.Tipo,A69B.InfoSATpresunto, A69B.InfoDOFpresunto, A69B.InfoDesvirtuaron, A69B.InfoDefinitivo, A69B.FechaSATpresunto, A69B.FechaDOFpresunto,");
                    SQL.AppendLine("A69B.FechaSATdesvirtuaron,A69B.FechaDOFdesvirtuaron,A69B.FechaSATdefinitivo,A69B.FechaDOFdefinitivo,A69B.IsArticulo69,A69B.EstatusInvestigacion,A69B.Origen,0,Dc.Adjunto");
                    SQL.AppendLine(string.Format("from {0} A69B", HeaderTableName));
                    // The explicit collation lets the book column be compared with the temp table,
                    // which takes tempdb's default collation; without it a collation conflict
                    // error is raised when the two differ.
                    SQL.AppendLine(string.Format("left outer join  #DocDi Dc on A69B.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC "));
                    SQL.AppendLine(string.Format("where num_doc>0 and A69B.RFC=@RFC order by A69B.FHA_ALTA desc", HeaderTableName));


                    // Fetches the next RFC before END; @@FETCH_STATUS turns non-zero after the
                    // last one and ends the loop.
                    SQL.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    SQL.AppendLine("END");

                    SQL.AppendLine("CLOSE #ListaNegra");
                    SQL.AppendLine("DEALLOCATE #ListaNegra ");
                    // The nvarchar dates are cast back to date, so a stored value that SQL Server
                    // cannot read as a date fails the whole batch.
                    SQL.AppendLine("select ID,RFC,RazonSocial,Tipo ,InfoSATpresunto,InfoDOFpresunto,InfoDesvirtuaron,InfoDefinitivo ,cast ((FechaSATpresunto) as date) as FechaSATpresunto ,cast((FechaDOFpresunto) as date) as FechaDOFpresunto,");
                    SQL.AppendLine("cast ((FechaSATdesvirtuaron) as date )as FechaSATdesvirtuaron ,cast((FechaDOFdesvirtuaron) as date) as FechaDOFdesvirtuaron  ,cast((FechaSATdefinitivo) as date) as FechaSATdefinitivo ,cast((FechaDOFdefinitivo) as date) as FechaDOFdefinitivo,IsArticulo69,EstatusInvestigacion,Origen,Marcar,Adjuntos  from #Articulo69B ");
                    SQL.AppendLine("order by ID,Origen");
                    SQL.AppendLine("drop table #Articulo69B");
                    SQL.AppendLine("drop table #DocDi");
                    
                    // Returns the script's result. When the book does not resolve, the empty
                    // DataTable created at the top is returned instead of null.
                    return Dt = SqlHelper.ExecuteDatatable(SQL.ToString(), ConnectionString);
                }
                return Dt;
            }
            catch (Exception ex) {
                throw new Exception(ex.Message);
            }

        }

        /// <summary>
        /// Produces the same columns set-based, without a cursor. All live rows are loaded, and for
        /// each RFC only the rows whose FechaSATpresunto date equals that RFC's latest one are
        /// kept.
        /// </summary>
        public DataTable GetListaRFC2() {
            DataTable Dt = new DataTable();

            StringBuilder SQL = new StringBuilder();
            try {
                CLS_MAESTRA maestra = new CLS_MAESTRA {
                    ConnectionString = ConnectionString
                };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                string HeaderTableNameD = maestra.GetHeaderTableName("Digitalizador_Articulo69");


                if (!string.IsNullOrEmpty(HeaderTableName)) {
                    SQL.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    SQL.AppendLine(string.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =1", HeaderTableNameD));
                    // Create a table with all the RFCs that are marked as Articulo 69 in this DB
                    SQL.AppendLine("create table #Articulo69B (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),InfoSATpresunto nvarchar(2000),InfoDOFpresunto nvarchar(2000),InfoDesvirtuaron nvarchar(2000),InfoDefinitivo nvarchar(100),FechaSATpresunto nvarchar(100),FechaDOFpresunto nvarchar(100),FechaSATdesvirtuaron nvarchar(100),FechaDOFdesvirtuaron nvarchar(100),FechaSATdefinitivo nvarchar(100),FechaDOFdefinitivo nvarchar(100),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");
                    SQL.AppendLine("insert into #Articulo69B ");
                    SQL.AppendLine("select A69B.num_doc,A69B.rfc,A69B.RazonSocial,A69B.Tipo,A69B.InfoSATpresunto, A69B.InfoDOFpresunto, A69B.InfoDesvirtuaron, A69B.InfoDefinitivo, A69B.FechaSATpresunto, A69B.FechaDOFpresunto,");
                    SQL.AppendLine("A69B.FechaSATdesvirtuaron,A69B.FechaDOFdesvirtuaron,A69B.FechaSATdefinitivo,A69B.FechaDOFdefinitivo,A69B.IsArticulo69,A69B.EstatusInvestigacion,A69B.Origen,0,Dc.Adjunto");
                    SQL.AppendLine(string.Format("from {0} A69B", HeaderTableName));
                    SQL.AppendLine("left outer join  #DocDi Dc on A69B.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC ");
                    SQL.AppendLine("where num_doc > 0");
                    // This ordering only affects insertion; the final select sets its own order.
                    SQL.AppendLine("order by A69B.FHA_ALTA desc");

                    // Create a table with the RFCs that appear more than once per origin
                    SQL.AppendLine("select rfc, origen, count(rfc) as total into #rfcdup  from #Articulo69B");
                    SQL.AppendLine("group by rfc, origen");
                    SQL.AppendLine("having count(rfc) > 1");
                    // Create a unique rfc table with the max presumption date
                    SQL.AppendLine("select A69B.rfc, max(cast((A69B.FechaSATpresunto) as date)) as fecha into #RFCUNIQ from #Articulo69B A69B");
                    SQL.AppendLine("left outer join  #rfcdup rd on A69B.RFC collate SQL_Latin1_General_CP1_CI_AS =rd.RFC");
                    SQL.AppendLine("group by  A69B.rfc");
                    SQL.AppendLine("order by A69B.rfc");

                    SQL.AppendLine("select A69B.ID, A69B.RFC, A69B.RazonSocial, Tipo, A69B.InfoSATpresunto, A69B.InfoDOFpresunto, A69B.InfoDesvirtuaron, A69B.InfoDefinitivo,");
                    SQL.AppendLine("cast((A69B.FechaSATpresunto) as date) as FechaSATpresunto, cast((A69B.FechaDOFpresunto) as date) as FechaDOFpresunto,");
                    SQL.AppendLine("cast((A69B.FechaSATdesvirtuaron) as date) as FechaSATdesvirtuaron, cast((A69B.FechaDOFdesvirtuaron) as date) as FechaDOFdesvirtuaron,");
                    SQL.AppendLine("cast((A69B.FechaSATdefinitivo) as date) as FechaSATdefinitivo, cast((A69B.FechaDOFdefinitivo) as date) as FechaDOFdefinitivo, A69B.IsArticulo69, A69B.EstatusInvestigacion, A69B.Origen, A69B.Marcar, A69B.Adjuntos");
                    SQL.AppendLine("from #Articulo69B  A69B");
                    SQL.AppendLine("left outer join  #RFCUNIQ RU on A69B.RFC collate SQL_Latin1_General_CP1_CI_AS =RU.RFC ");
                    // Equality drops rows with a NULL FechaSATpresunto and keeps ties. For
                    // example, an RFC with rows on two different dates keeps only the later date's
                    // rows, and two rows sharing that date, such as one per origin, are both
                    // returned.
                    SQL.AppendLine("WHERE cast ((A69B.FechaSATpresunto) as date) = RU.FECHA");
                    SQL.AppendLine("order by ID, Origen");
                    SQL.AppendLine("drop table #Articulo69B");
                    SQL.AppendLine("drop table #DocDi");
                    SQL.AppendLine("drop table #rfcdup");
                    SQL.AppendLine("DROP TABLE #RFCUNIQ");

                    return Dt = SqlHelper.ExecuteDatatable(SQL.ToString(), ConnectionString);
                }
                return Dt;
            }
            catch (Exception ex) {
                throw new Exception(ex.Message);
            }

        }
        public DataTable GetListaRFC(string FHAINI, string FHAFIN, string Campo, string Origen) {
            DataTable Dt = new DataTable();

            StringBuilder SQL = new StringBuilder();
            string campo = string.Empty;
            string origen = string.Empty;
            try {
                // With no date filter only the origin condition varies; a blank fragment keeps the
                // format slots valid.
                if (Campo == "Todos") {
                    campo = " ";
                    if (Origen == "Todos") {
                        origen = " ";
                    } else {
                        origen = string.Format(" and origen ='{0}'", EscapeSql(Origen));
                    }

                } else {
                    // Campo is a column name passed through CLS_Articulo69DAL.QuoteIdentifier.
                    // dateadd(dd, datediff(dd, 0, x), 0) truncates each value to midnight, so
                    // BETWEEN covers whole days: a value at 18:30 on the FHAFIN day is included.
                    campo = string.Format(" and dateadd(dd, datediff(dd, 0, {0}), 0) BETWEEN dateadd(dd, datediff(dd, 0, '{1}'), 0) and dateadd(dd, datediff(dd, 0, '{2}'), 0)", CLS_Articulo69DAL.QuoteIdentifier(Campo), EscapeSql(FHAINI), EscapeSql(FHAFIN));
                    if (Origen == "Todos") {
                        origen = " ";
                    } else {
                        origen = string.Format(" and origen ='{0}'", EscapeSql(Origen));
                    }
                }

                CLS_MAESTRA maestra = new CLS_MAESTRA {
                    ConnectionString = ConnectionString
                };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                string HeaderTableNameD = maestra.GetHeaderTableName("Digitalizador_Articulo69");

                if (!string.IsNullOrEmpty(HeaderTableName)) {
                    SQL.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    SQL.AppendLine(string.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =1", HeaderTableNameD));
                    SQL.AppendLine("create table #Articulo69B (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),InfoSATpresunto nvarchar(2000),InfoDOFpresunto nvarchar(2000),InfoDesvirtuaron nvarchar(2000),InfoDefinitivo nvarchar(100),FechaSATpresunto nvarchar(100),FechaDOFpresunto nvarchar(100),FechaSATdesvirtuaron nvarchar(100),FechaDOFdesvirtuaron nvarchar(100),FechaSATdefinitivo nvarchar(100),FechaDOFdefinitivo nvarchar(100),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");
                    SQL.AppendLine("declare @ID int");

                    SQL.AppendLine("declare @RFC nvarchar(30)");
                    SQL.AppendLine("set @ID =0");
                    SQL.AppendLine("set @RFC =''");
                    SQL.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    // The filters limit which RFCs the cursor visits. The per-RFC fetch below
                    // still takes that RFC's newest live record without them, so the row shown may
                    // not itself satisfy the date or origin filter.
                    SQL.AppendLine(string.Format("SELECT distinct rfc from {0} where num_doc>0 {1} {2}", HeaderTableName, campo, origen));
                    SQL.AppendLine("OPEN #ListaNegra  ");
                    SQL.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    SQL.AppendLine("INTO @RFC");
                    SQL.AppendLine("WHILE @@FETCH_STATUS = 0  ");


                    SQL.AppendLine("BEGIN  ");

                    SQL.AppendLine("insert into #Articulo69B ");
                    SQL.AppendLine("select top 1 A69B.num_doc,A69B.rfc,A69B.RazonSocial, A69B.Tipo,A69B.InfoSATpresunto, A69B.InfoDOFpresunto, A69B.InfoDesvirtuaron, A69B.InfoDefinitivo, A69B.FechaSATpresunto, A69B.FechaDOFpresunto,");
                    SQL.AppendLine("A69B.FechaSATdesvirtuaron,A69B.FechaDOFdesvirtuaron,A69B.FechaSATdefinitivo,A69B.FechaDOFdefinitivo,A69B.IsArticulo69,A69B.EstatusInvestigacion,A69B.Origen,0,Dc.Adjunto");
                    SQL.AppendLine(string.Format("from {0} A69B", HeaderTableName));
                    SQL.AppendLine(string.Format("left outer join  #DocDi Dc on A69B.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC "));
                    // As in the other cursor loops, this picks the newest live record of the
                    // current RFC.
                    SQL.AppendLine(string.Format("where A69B.num_doc>0 and A69B.RFC=@RFC order by A69B.FHA_ALTA desc", HeaderTableName));

                    SQL.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    SQL.AppendLine("END");

                    SQL.AppendLine("CLOSE #ListaNegra");
                    SQL.AppendLine("DEALLOCATE #ListaNegra ");
                    SQL.AppendLine("select ID,RFC,RazonSocial,Tipo ,InfoSATpresunto,InfoDOFpresunto,InfoDesvirtuaron,InfoDefinitivo ,cast ((FechaSATpresunto) as date) as FechaSATpresunto ,cast((FechaDOFpresunto) as date) as FechaDOFpresunto,");
                    SQL.AppendLine("cast ((FechaSATdesvirtuaron) as date )as FechaSATdesvirtuaron ,cast((FechaDOFdesvirtuaron) as date) as FechaDOFdesvirtuaron  ,cast((FechaSATdefinitivo) as date) as FechaSATdefinitivo ,cast((FechaDOFdefinitivo) as date) as FechaDOFdefinitivo,IsArticulo69,EstatusInvestigacion,Origen,Marcar,Adjuntos  from #Articulo69B ");
                    SQL.AppendLine("order by ID,Origen");
                    SQL.AppendLine("drop table #Articulo69B");
                    SQL.AppendLine("drop table #DocDi");

                    // Returns the result, or an empty DataTable when the book does not resolve.
                    return Dt = SqlHelper.ExecuteDatatable(SQL.ToString(), ConnectionString);
                }
                return Dt;
            }
            catch (Exception ex) {
                throw new Exception(ex.Message);
            }

        }
        /// <summary>
        /// Compares the requested Tipo with the Tipo of the RFC's newest live record, the only row
        /// fetched. It returns that record's num_doc on an exact match or when the stored Tipo is
        /// empty. It returns 0 when no row exists, when the stored Tipo is Presunto and the request
        /// differs, or when the request is Presunto and the stored Tipo is Definitivo or
        /// Desvirtuado.
        /// </summary>
        public int ValidarRFC(string RFC, string Tipo) {
            DataTable Dt = new DataTable();
            try {
                string[] Status = { "Presunto", "Definitivo", "Desvirtuado" };
                CLS_MAESTRA maestra = new CLS_MAESTRA {
                    ConnectionString = ConnectionString
                };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName)) {
                    // Only the newest record of the RFC is fetched, so the loop below runs at most
                    // once.
                    string Sql = string.Format("select top 1 num_doc,RFC,RazonSocial,Tipo,InfoSATPresunto,InfoDOFPresunto,InfoDesvirtuaron,InfoDefinitivo,EstatusInvestigacion,FechaSATPresunto,FechaDOFPresunto,FechaSATDesvirtuaron,FechaDOFDesvirtuaron,FechaSATDefinitivo,FechaDOFDefinitivo,IsArticulo69,EstatusInvestigacion,Origen from {0} where num_doc>0  and rfc='{1}' order by FHA_ALTA desc;", HeaderTableName, EscapeSql(RFC));
                    Dt = SqlHelper.ExecuteDatatable(Sql, ConnectionString);

                    if (Dt != null && Dt.Rows.Count > 0) {
                        foreach (DataRow row in Dt.Rows) {
                            if (row["Tipo"].ToString() == Status[0].ToString()) {
                                if (Tipo == Status[0].ToString()) {
                                    return Convert.ToInt32(row["num_doc"].ToString());
                                } else {
                                    return 0;
                                }
                            } else if (row["Tipo"].ToString() == Status[1].ToString()) {
                                if (Tipo == Status[1].ToString()) {
                                    return Convert.ToInt32(row["num_doc"].ToString());
                                } else if (Tipo == Status[0].ToString()) {
                                    return 0;
                                }
                            } else if (row["Tipo"].ToString() == Status[2].ToString()) {
                                if (Tipo == Status[2].ToString()) {
                                    return Convert.ToInt32(row["num_doc"].ToString());
                                } else if (Tipo == Status[0].ToString()) {
                                    return 0;
                                }
                            }else if (row["Tipo"].ToString() == "") 
                            {
                                return Convert.ToInt32(row["num_doc"].ToString());
                            }
                        
                        }
                    } else {
                        return 0;
                    }
                } 

                // -1 when the book does not resolve or when none of the branches above returned.
                return -1;
            }
            catch (Exception ex) {
                throw new Exception(ex.Message);
            }
        }

        public int CambiarEstatusInvestigacion(string ListaID, string Estatus) {
            try {
                CLS_EstatusInvestigacionInfo estatus = new CLS_EstatusInvestigacionInfo();
                CLS_MAESTRA maestra = new CLS_MAESTRA {
                    ConnectionString = ConnectionString
                };
                string HeaderTableName = maestra.GetHeaderTableName(BookName);
                List<CLS_EstatusInvestigacionInfo> investigacionInfos = new List<CLS_EstatusInvestigacionInfo>();
                if (!string.IsNullOrEmpty(HeaderTableName)) {
                    // ListaID is formatted by CLS_Articulo69DAL.ToIdList into the IN list, and the
                    // status text is escaped into a literal.
                    string sql = string.Format("UPDATE {0} SET EstatusInvestigacion = '{1}' WHERE NUM_DOC in ({2}); SELECT @@ROWCOUNT;", HeaderTableName, EscapeSql(Estatus), CLS_Articulo69DAL.ToIdList(ListaID));
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(sql, ConnectionString));
                } else {
                    return -1;
                }

            }
            catch (Exception ex) {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns the newest live record for the RFC with all its columns. The table is empty when
        /// none exists, and the method returns null when the book does not resolve.
        /// </summary>
        public DataTable ValidarEstatusRFC(string RFC) {
            
            DataTable Dt = new DataTable();
            try {
                CLS_MAESTRA maestra = new CLS_MAESTRA {
                    ConnectionString = ConnectionString
                };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName)) {
                    string Sql = string.Format("select top 1 * from {0} where num_doc>0 and rfc='{1}' order by FHA_ALTA desc;", HeaderTableName, EscapeSql(RFC));
                    return Dt = SqlHelper.ExecuteDatatable(Sql, ConnectionString);
                } else {
                    return null;
                }
            }
            catch (Exception ex) {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Cursor version of GetListaRFC limited to the RFCs in ListaRFC, with the same
        /// newest-record and attachment logic.
        /// </summary>
        public DataTable GetListaRFC(string ListaRFC) {
            
            DataTable Dt = new DataTable();

            StringBuilder SQL = new StringBuilder();
            try {
                CLS_MAESTRA maestra = new CLS_MAESTRA {
                    ConnectionString = ConnectionString
                };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                string HeaderTableNameD = maestra.GetHeaderTableName("Digitalizador_Articulo69");
                // An empty or null list is replaced by a quoted empty literal, so the IN clause
                // built by CLS_Articulo69DAL.QuoteSqlList is never empty.
                if (string.IsNullOrEmpty(ListaRFC))ListaRFC = "''";
                if (!string.IsNullOrEmpty(HeaderTableName)) {
                    SQL.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    SQL.AppendLine(string.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =1", HeaderTableNameD));
                    SQL.AppendLine("create table #Articulo69B (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),InfoSATpresunto nvarchar(2000),InfoDOFpresunto nvarchar(2000),InfoDesvirtuaron nvarchar(2000),InfoDefinitivo nvarchar(100),FechaSATpresunto nvarchar(100),FechaDOFpresunto nvarchar(100),FechaSATdesvirtuaron nvarchar(100),FechaDOFdesvirtuaron nvarchar(100),FechaSATdefinitivo nvarchar(100),FechaDOFdefinitivo nvarchar(100),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");
                    SQL.AppendLine("declare @ID int");
                    SQL.AppendLine("declare @RFC nvarchar(30)");
                    SQL.AppendLine("set @ID =0");
                    SQL.AppendLine("set @RFC =''");
                    SQL.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    SQL.AppendLine(string.Format("SELECT distinct rfc from {0} where num_doc>0 and  rfc in ({1})", HeaderTableName,CLS_Articulo69DAL.QuoteSqlList(ListaRFC)));
                    SQL.AppendLine("OPEN #ListaNegra  ");
                    SQL.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    SQL.AppendLine("INTO @RFC");
                    SQL.AppendLine("WHILE @@FETCH_STATUS = 0  ");

                    SQL.AppendLine("BEGIN  ");
                    SQL.AppendLine("insert into #Articulo69B ");
                    SQL.AppendLine("select top 1 A69B.num_doc,A69B.rfc,A69B.RazonSocial,A69B.Tipo,A69B.InfoSATpresunto, A69B.InfoDOFpresunto, A69B.InfoDesvirtuaron, A69B.InfoDefinitivo, A69B.FechaSATpresunto, A69B.FechaDOFpresunto,");
                    SQL.AppendLine("A69B.FechaSATdesvirtuaron,A69B.FechaDOFdesvirtuaron,A69B.FechaSATdefinitivo,A69B.FechaDOFdefinitivo,A69B.IsArticulo69,A69B.EstatusInvestigacion,A69B.Origen,0,Dc.Adjunto");
                    SQL.AppendLine(string.Format("from {0} A69B", HeaderTableName));
                    SQL.AppendLine(string.Format("left outer join  #DocDi Dc on A69B.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC "));
                    SQL.AppendLine(string.Format("where A69B.num_doc>0 and A69B.RFC=@RFC order by A69B.FHA_ALTA desc", HeaderTableName));

                    SQL.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    SQL.AppendLine("END");

                    SQL.AppendLine("CLOSE #ListaNegra");
                    SQL.AppendLine("DEALLOCATE #ListaNegra ");
                    SQL.AppendLine("select ID,RFC,RazonSocial,Tipo ,InfoSATpresunto,InfoDOFpresunto,InfoDesvirtuaron,InfoDefinitivo ,cast ((FechaSATpresunto) as date) as FechaSATpresunto ,cast((FechaDOFpresunto) as date) as FechaDOFpresunto,");
                    SQL.AppendLine("cast ((FechaSATdesvirtuaron) as date )as FechaSATdesvirtuaron ,cast((FechaDOFdesvirtuaron) as date) as FechaDOFdesvirtuaron  ,cast((FechaSATdefinitivo) as date) as FechaSATdefinitivo ,cast((FechaDOFdefinitivo) as date) as FechaDOFdefinitivo,IsArticulo69,EstatusInvestigacion,Origen,Marcar,Adjuntos  from #Articulo69B ");
                    SQL.AppendLine("order by ID,Origen");
                    SQL.AppendLine("drop table #Articulo69B");
                    SQL.AppendLine("drop table #DocDi");

                    return Dt = SqlHelper.ExecuteDatatable(SQL.ToString(), ConnectionString);
                }
                return Dt;
            }
            catch (Exception ex) {
                throw new Exception(ex.Message);
            }

        }
        /// <summary>
        /// Runs the cursor listing against another database given by ConexionSucursales. This
        /// overwrites the HeaderTableName field with that database's table and stamps every row
        /// with the caller's Empresa and Division values.
        /// </summary>
        public DataTable GetListaRFCSucursales(string ConexionSucursales, string Empresa, string Division) {

            DataTable Dt = new DataTable();

            StringBuilder SQL = new StringBuilder();
            try {
                CLS_MAESTRA maestra = new CLS_MAESTRA {
                    ConnectionString = ConexionSucursales
                };
                // The lookup uses the branch connection, so the table name is the one registered
                // in that database.
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                string HeaderTableNameD = maestra.GetHeaderTableName("Digitalizador_Articulo69");

                if (!string.IsNullOrEmpty(HeaderTableName)) {
                    SQL.AppendLine("create table #Articulo69 (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),Origen nvarchar(50),Empresa nvarchar(2000),EstatusInvestigacion nvarchar(150),Usuario nvarchar(100),FechaCambio datetime, Division nvarchar(500))");
                    SQL.AppendLine("declare @ID int");
                    SQL.AppendLine("declare @RFC nvarchar(30)");
                    SQL.AppendLine("set @ID =0");
                    SQL.AppendLine("set @RFC =''");
                    SQL.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    SQL.AppendLine(string.Format("SELECT distinct rfc from {0} where num_doc>0", HeaderTableName));
                    SQL.AppendLine("OPEN #ListaNegra  ");
                    SQL.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    SQL.AppendLine("INTO @RFC");
                    SQL.AppendLine("WHILE @@FETCH_STATUS = 0  ");


                    SQL.AppendLine("BEGIN  ");
                    SQL.AppendLine("insert into #Articulo69 ");
                    SQL.AppendLine(string.Format("select top 1 num_doc,rfc,RazonSocial,Tipo,Origen,'{0}',", EscapeSql(Empresa)));
                    // The last user is ULTIMOUSR, falling back to USUARIO, and the change date is
                    // FHA_CAMBIO, falling back to FHA_ALTA. The isnull(...,'')='' test treats NULL
                    // as missing.
                    SQL.AppendLine(string.Format("EstatusInvestigacion,case when isnull(ULTIMOUSR ,'' )='' then USUARIO else ULTIMOUSR end , case when isnull(FHA_CAMBIO,'' )='' then FHA_ALTA else FHA_CAMBIO end,'{0}' ", EscapeSql(Division)));

                    // As elsewhere, the newest live record per RFC is kept.
                    SQL.AppendLine(string.Format("from {0} where num_doc>0 and RFC=@RFC order by FHA_ALTA desc", HeaderTableName));

                    SQL.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    SQL.AppendLine("END");

                    SQL.AppendLine("CLOSE #ListaNegra");
                    SQL.AppendLine("DEALLOCATE #ListaNegra ");
                    SQL.AppendLine("select *  from #Articulo69 order by ID");
                    SQL.AppendLine("drop table #Articulo69");



                    // The script runs on the branch connection, not on ConnectionString.
                    return Dt = SqlHelper.ExecuteDatatable(SQL.ToString(), ConexionSucursales);
                }
                return Dt;
            }
            catch (Exception ex) {
                throw new Exception(ex.Message);
            }

        }

        /// <summary>
        /// Obtiene la lista de clientes guardados en el libro eBook clients
        /// </summary>
        /// <returns></returns>
        public List<CLS_ClientInfo> GetClients() {
            // Delegates to CLS_ClientDAL and rethrows failures with a prefixed message.
            try {
                CLS_ClientDAL obj = new CLS_ClientDAL();
                return obj.GetClients();
            }
            catch (Exception ex) {
                throw new Exception(string.Format("CLS_Articulo69DAL.GetClients: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Reports whether the RFC is a live supplier or client by checking the eSupplier book
        /// first. An RFC in both books returns "Proveedores".
        /// </summary>
        public string ValidarOrigenRFC(string RFC) {
            string Origen =string.Empty;
            DataTable Dt = new DataTable();
            string Proveedores = string.Empty;
            string Clientes = string.Empty;
            try {
                CLS_MAESTRA maestra = new CLS_MAESTRA {
                    ConnectionString = ConnectionString
                };

                Proveedores = maestra.GetHeaderTableName("eSupplier");
                Clientes = maestra.GetHeaderTableName("eClient");
                // A book that does not resolve is skipped, and the check moves on to the next one.
                if (!string.IsNullOrEmpty(Proveedores)) {
                    string Sql = string.Format("select * from {0} where num_doc>0 and  rfc='{1}'", Proveedores, EscapeSql(RFC));
                    Dt = SqlHelper.ExecuteDatatable(Sql, ConnectionString);

                    if (Dt != null && Dt.Rows.Count > 0) {
                        return Origen = "Proveedores";
                    }
                }

                if (!string.IsNullOrEmpty(Clientes)) {
                    string Sql = string.Format("select * from {0} where num_doc>0 and rfc='{1}';", Clientes, EscapeSql(RFC));
                    Dt = SqlHelper.ExecuteDatatable(Sql, ConnectionString);

                    if (Dt != null && Dt.Rows.Count > 0) {
                        return Origen = "Clientes";
                    }
                }
                // Empty means the RFC was found in neither book.
                return string.Empty;
            }
            catch (Exception) {

                // Every exception also yields an empty string, so callers cannot tell a failed
                // query from an RFC that is not registered.
                return string.Empty;
            }
        }

        /// <summary>
        /// Combines the RFC-list overload with the date and origin filters. The cursor visits only
        /// RFCs that are in the list and also pass both filters.
        /// </summary>
        public DataTable GetListaRFC(string FHAINI, string FHAFIN, string Campo, string Origen, string ListaRFC) {
            DataTable Dt = new DataTable();

            StringBuilder SQL = new StringBuilder();
            string campo = string.Empty;
            string origen = string.Empty;
            string ListaRFC2 = string.Empty;
            try {
                if (Campo == "Todos") {
                    campo = " ";
                    if (Origen == "Todos") {
                        origen = " ";
                    } else {
                        origen = string.Format(" and origen ='{0}'", EscapeSql(Origen));
                    }

                } else {
                    // Uses the same midnight-truncation rule as the filter overload, so the range
                    // includes whole start and end days.
                    campo = string.Format(" and dateadd(dd, datediff(dd, 0, {0}), 0) BETWEEN dateadd(dd, datediff(dd, 0, '{1}'), 0) and dateadd(dd, datediff(dd, 0, '{2}'), 0)", CLS_Articulo69DAL.QuoteIdentifier(Campo), EscapeSql(FHAINI), EscapeSql(FHAFIN));
                    if (Origen == "Todos") {
                        origen = " ";
                    } else {
                        origen = string.Format(" and origen ='{0}'", EscapeSql(Origen));
                    }
                }

                CLS_MAESTRA maestra = new CLS_MAESTRA {
                    ConnectionString = ConnectionString
                };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                string HeaderTableNameD = maestra.GetHeaderTableName("Digitalizador_Articulo69");

                // Keeps the IN list non-empty, as in GetListaRFC(string), before
                // CLS_Articulo69DAL.QuoteSqlList formats it.
                if (string.IsNullOrEmpty(ListaRFC))ListaRFC = "''";
                if (!string.IsNullOrEmpty(HeaderTableName)) {
                    SQL.AppendLine("create table #DocDi (RFC Nvarchar(30),Adjunto BIT)");
                    SQL.AppendLine(string.Format("insert into #DocDi select RFC,CAST (1 as bit) from {0} where NUM_DOC >0 and TipoArticulo =1", HeaderTableNameD));
                    SQL.AppendLine("create table #Articulo69B (ID int,RFC nvarchar(30),RazonSocial nvarchar(2000),Tipo nvarchar(50),InfoSATpresunto nvarchar(2000),InfoDOFpresunto nvarchar(2000),InfoDesvirtuaron nvarchar(2000),InfoDefinitivo nvarchar(100),FechaSATpresunto nvarchar(100),FechaDOFpresunto nvarchar(100),FechaSATdesvirtuaron nvarchar(100),FechaDOFdesvirtuaron nvarchar(100),FechaSATdefinitivo nvarchar(100),FechaDOFdefinitivo nvarchar(100),IsArticulo69 bit,EstatusInvestigacion nvarchar(150),Origen nvarchar(50),Marcar Bit, Adjuntos BIT)");
                    SQL.AppendLine("declare @ID int");
                    SQL.AppendLine("declare @RFC nvarchar(30)");
                    SQL.AppendLine("set @ID =0");
                    SQL.AppendLine("set @RFC =''");
                    SQL.AppendLine("DECLARE #ListaNegra CURSOR FOR ");
                    // The list, date and origin fragments restrict the cursor's source only; the
                    // fetch inside the loop reads the newest record without them.
                    SQL.AppendLine(string.Format("SELECT distinct rfc from {0} where num_doc>0 and rfc in({1}) {2} {3}", HeaderTableName, CLS_Articulo69DAL.QuoteSqlList(ListaRFC), campo, origen));
                    SQL.AppendLine("OPEN #ListaNegra  ");
                    SQL.AppendLine("FETCH NEXT FROM #ListaNegra   ");
                    SQL.AppendLine("INTO @RFC");
                    SQL.AppendLine("WHILE @@FETCH_STATUS = 0  ");


                    SQL.AppendLine("BEGIN  ");

                    SQL.AppendLine("insert into #Articulo69B ");
                    SQL.AppendLine("select top 1 A69B.num_doc,A69B.rfc,A69B.RazonSocial, A69B.Tipo,A69B.InfoSATpresunto, A69B.InfoDOFpresunto, A69B.InfoDesvirtuaron, A69B.InfoDefinitivo, A69B.FechaSATpresunto, A69B.FechaDOFpresunto,");
                    SQL.AppendLine("A69B.FechaSATdesvirtuaron,A69B.FechaDOFdesvirtuaron,A69B.FechaSATdefinitivo,A69B.FechaDOFdefinitivo,A69B.IsArticulo69,A69B.EstatusInvestigacion,A69B.Origen,0,Dc.Adjunto ");
                    SQL.AppendLine(string.Format("from {0} A69B", HeaderTableName));
                    SQL.AppendLine(string.Format("left outer join  #DocDi Dc on A69B.RFC collate SQL_Latin1_General_CP1_CI_AS =Dc.RFC "));
                    SQL.AppendLine(string.Format("where A69B.num_doc>0 and A69B.RFC=@RFC order by A69B.FHA_ALTA desc", HeaderTableName));

                    SQL.AppendLine("FETCH NEXT FROM #ListaNegra INTO @RFC");
                    SQL.AppendLine("END");

                    SQL.AppendLine("CLOSE #ListaNegra");
                    SQL.AppendLine("DEALLOCATE #ListaNegra ");
                    SQL.AppendLine("select ID,RFC,RazonSocial,Tipo ,InfoSATpresunto,InfoDOFpresunto,InfoDesvirtuaron,InfoDefinitivo ,cast ((FechaSATpresunto) as date) as FechaSATpresunto ,cast((FechaDOFpresunto) as date) as FechaDOFpresunto,");
                    SQL.AppendLine("cast ((FechaSATdesvirtuaron) as date )as FechaSATdesvirtuaron ,cast((FechaDOFdesvirtuaron) as date) as FechaDOFdesvirtuaron  ,cast((FechaSATdefinitivo) as date) as FechaSATdefinitivo ,cast((FechaDOFdefinitivo) as date) as FechaDOFdefinitivo,IsArticulo69,EstatusInvestigacion,Origen,Marcar,Adjuntos  from #Articulo69B ");
                    SQL.AppendLine("order by ID,Origen");
                    SQL.AppendLine("drop table #Articulo69B");
                    SQL.AppendLine("drop table #DocDi");


                    return Dt = SqlHelper.ExecuteDatatable(SQL.ToString(), ConnectionString);
                }
                return Dt;
            }
            catch (Exception ex) {
                // Unlike the other list overloads, the rethrown message carries a method prefix.
                throw new Exception(string.Format("GetListaRFC: {0}", ex.Message));
            }

        }
        /// <summary>
        /// Soft-deletes every live record of the RFC at once. For example, rows 5, 9 and 12 become
        /// -5, -9 and -12, and all of them disappear from the num_doc&gt;0 reads.
        /// </summary>
        public int DeleteByRFC(string RFC) {
            try {
                CLS_MAESTRA maestra = new CLS_MAESTRA {
                    ConnectionString = ConnectionString
                };
                HeaderTableName = maestra.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(HeaderTableName)) {
                    // Only rows with NUM_DOC > 0 are negated, so records already deleted are not
                    // flipped back to positive.
                    string sql = string.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC >0 and RFC='{1}';", HeaderTableName, EscapeSql(RFC));
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(sql, ConnectionString));
                }

                // int.MinValue means the book did not resolve.
                return int.MinValue;
            }
            catch (Exception ex) {
                throw new Exception(ex.Message);
            }

        }


        /// <summary>
        /// Rebuilds the book from LN69b. It empties the table, inserts listed RFCs that are live
        /// clients (tipo 2 or 0) and/or live suppliers (tipo 1 or 0), numbers the new rows from the
        /// block folio counter, and returns them.
        /// </summary>
        public DataTable GetBoletinados(int tipo) {
            try {
                DataTable Dt = new DataTable();
                CLS_MAESTRA maestra = new CLS_MAESTRA {
                    ConnectionString = ConnectionString
                };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                string eSupplierHT = maestra.GetHeaderTableName("eSupplier");
                StringBuilder SQL = new StringBuilder();
                // The TRUNCATE is only text at this point; it runs only when the table resolves,
                // because the batch is executed inside that check.
                SQL.AppendLine(String.Format("TRUNCATE TABLE {0}", HeaderTableName));
                string where = string.Empty;
                if (!string.IsNullOrEmpty(HeaderTableName)) {
                    // Client matches are read from the ECLIENT table by its literal name, while
                    // supplier matches use the resolved eSupplier table.
                    if (tipo == 2 || tipo == 0) { // VALIDACIÓN LN-ECLIENT
                        where = "WHERE ORIGEN='Clientes'";
                        SQL.AppendFormat("INSERT INTO {0}(RFC,RAZONSOCIAL,TIPO,infosatpresunto,infodofpresunto,infodesvirtuaron,infodefinitivo, ", HeaderTableName);
                        SQL.Append("ISARTICULO69, ESTATUSINVESTIGACION, ORIGEN, FechaSATPresunto, fechadofpresunto, fechasatdesvirtuaron, fechadofdesvirtuaron, fechasatdefinitivo, fechadofdefinitivo)");
                        // Each inserted row gets IsArticulo69 = 1, an empty status and an Origen
                        // fixed by the branch.
                        SQL.AppendLine("SELECT RFC, NOMBRE,TIPO, infosatpresunto,infodofpresunto,infodesvirtuaron,infodefinitivo, 1,'', 'Clientes',");
                        // SUBSTRING with start 0 and length 11 yields the first 10 characters,
                        // because the position before the string counts toward the length. Style
                        // 103 then reads them as dd/mm/yyyy. A NULL or empty source becomes NULL.
                        SQL.AppendLine("CASE WHEN LEN(ISNULL(fhasatpresunto, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhasatpresunto,0, 11),103)END, ");
                        SQL.AppendLine("CASE WHEN LEN(ISNULL(fhadofpresunto, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhadofpresunto,0, 11),103)END, ");
                        SQL.AppendLine("CASE WHEN LEN(ISNULL(fhasatdesvirtuaron, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhasatdesvirtuaron,0, 11),103)END, ");
                        SQL.AppendLine("CASE WHEN LEN(ISNULL(fhadofdesvirtuaron, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhadofdesvirtuaron,0, 11),103)END, ");
                        SQL.AppendLine("CASE WHEN LEN(ISNULL(fhasatdefinitivos, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhasatdefinitivos,0, 11),103)END, ");
                        SQL.AppendLine("CASE WHEN LEN(ISNULL(fhadofdefinitivos, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhadofdefinitivos,0, 11),103)END");
                        SQL.AppendLine("FROM LN69b AS LN WHERE RFC IN (SELECT RFC FROM ECLIENT WHERE NUM_DOC > 0);");

                    }

                    // The WHERE for the returned rows follows tipo. Tipo 2 sets the clients filter
                    // and skips this block. Tipo 1 reaches here with an empty where and sets the
                    // suppliers filter. Tipo 0 sets the clients filter above and then clears it
                    // here, so every row is returned.
                    if (tipo == 1 || tipo == 0) { // VALIDACIÓN LN-ESUPPLIER
                        if (string.IsNullOrEmpty(where)) {
                            where = "WHERE ORIGEN='Proveedores'";
                        } else {
                            where = "";
                        }
                        SQL.AppendFormat("INSERT INTO {0}(RFC,RAZONSOCIAL,TIPO,infosatpresunto,infodofpresunto,infodesvirtuaron,infodefinitivo, ISARTICULO69,ESTATUSINVESTIGACION,ORIGEN, ", HeaderTableName);
                        SQL.Append(" FechaSATPresunto,fechadofpresunto,fechasatdesvirtuaron,fechadofdesvirtuaron,fechasatdefinitivo,fechadofdefinitivo)");
                        SQL.AppendLine("SELECT RFC, NOMBRE,TIPO, infosatpresunto,infodofpresunto,infodesvirtuaron,infodefinitivo, 1,'', 'Proveedores', ");
                        SQL.AppendLine("CASE WHEN LEN(ISNULL(fhasatpresunto, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhasatpresunto,0, 11),103)END, ");
                        SQL.AppendLine("CASE WHEN LEN(ISNULL(fhadofpresunto, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhadofpresunto,0, 11),103)END, ");
                        SQL.AppendLine("CASE WHEN LEN(ISNULL(fhasatdesvirtuaron, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhasatdesvirtuaron,0, 11),103)END, ");
                        SQL.AppendLine("CASE WHEN LEN(ISNULL(fhadofdesvirtuaron, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhadofdesvirtuaron,0, 11),103)END, ");
                        SQL.AppendLine("CASE WHEN LEN(ISNULL(fhasatdefinitivos, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhasatdefinitivos,0, 11),103)END, ");
                        SQL.AppendLine("CASE WHEN LEN(ISNULL(fhadofdefinitivos, '')) < 1 THEN NULL ELSE CONVERT(DATE, SUBSTRING(fhadofdefinitivos,0, 11),103)END ");
                        // Supplier RFCs come from the resolved eSupplier header table, limited to
                        // its live rows.
                        SQL.AppendFormat("FROM LN69b AS LN WHERE RFC IN (SELECT RFC FROM {0} WHERE NUM_DOC > 0);", eSupplierHT);

                    }
                    SQL.AppendLine("DECLARE @NUM_DOC NUMERIC;");
                    // Starts one below the active folio for this table, so the first row numbered
                    // gets exactly FOL_ACT.
                    SQL.AppendFormat("SET @NUM_DOC = ((SELECT TOP 1 FOL_ACT FROM DBCONF_BLOQ WHERE DES_BLOQ='{0}' AND ESTATUS='A' )-1);", HeaderTableName);
                    // The combined SET @NUM_DOC = NUM_DOC = @NUM_DOC + 1 increments the variable
                    // and writes it to each NULL row in turn, and MAXDOP 1 keeps the update on a
                    // single thread. With FOL_ACT 100 and three new rows, they get 100, 101 and
                    // 102.
                    SQL.AppendFormat("UPDATE {0} SET @NUM_DOC = NUM_DOC= @NUM_DOC + 1 WHERE NUM_DOC IS NULL  OPTION(MAXDOP 1);",HeaderTableName);
                    // Moves the folio past the last number used; in that example FOL_ACT becomes
                    // 103.
                    SQL.AppendFormat("UPDATE DBCONF_BLOQ SET FOL_ACT=@NUM_DOC+1 WHERE DES_BLOQ='{0}';", HeaderTableName);
                    // Reads back the rebuilt table with the filter chosen from tipo.
                    SQL.AppendFormat("SELECT * FROM {0} {1}",HeaderTableName,where);

                    DataTable dt = SqlHelper.ExecuteDatatable(SQL.ToString(), ConnectionString);
                    // A rebuild that leaves no rows returns null rather than an empty table.
                    if (dt != null && dt.Rows.Count > 0)
                        return dt;

                    return null;
                }

                // null also when the book table does not resolve.
                return null;
            }
            catch (Exception ex) {
                throw new Exception(string.Format("GetBoletinados: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Looks up the given RFCs directly in LN69b. ID is the live book record's NUM_DOC, or 0
        /// when the RFC is not in the book, and IsArticulo69 comes from Descargado, or 0 when NULL.
        /// </summary>
        public DataTable GetBoletinadosRFC(string RFCs) {
            try {
                CLS_MAESTRA maestra = new CLS_MAESTRA {
                    ConnectionString = ConnectionString
                };
                HeaderTableName = maestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName)) {
                    // Origen is always 'Clientes' in this result. Because the left join is made on
                    // RFC, an RFC with several live book records returns one row per record.
                    string sql = string.Format("select isnull({0}.NUM_DOC,0) as ID, ln.RFC,ln.Nombre as RazonSocial, ln.Tipo,ln.InfoSATpresunto,ln.InfoDOFpresunto, ln.InfoDesvirtuaron, ln.InfoDefinitivo, ln.FhaSATpresunto as FechaSATPresunto, ln.FhaDOFpresunto as FechaDOFPresunto,ln.FhaSATdesvirtuaron as FechaSATDesvirtuaron,ln.FhaDOFdesvirtuaron as FechaDOFDesvirtuaron, ln.FhaSATdefinitivos as FechaSATDefinitivo, ln.FhaDOFdefinitivos as FechaDOFDefinitivo, '' as EstatusInvestigacion, 'Clientes' as Origen, isnull(ln.Descargado, 0) as IsArticulo69 from ln69b as ln left join {0} on {0}.rfc = ln.rfc AND {0}.NUM_DOC > 0 WHERE ln.RFC in ({1});", HeaderTableName,CLS_Articulo69DAL.QuoteSqlList(RFCs));
                    DataTable dt = SqlHelper.ExecuteDatatable(sql, ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                        return dt;
                    // No matching LN69b rows gives null, not an empty table.
                    return null;
                }
                return null;
            }
            catch (Exception ex) {
                throw new Exception(string.Format("GetBoletinadosRFC: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns true only when the FHA_ALTA read from ln69 falls on today's local date. A value
        /// from yesterday at 23:59 gives days = 1, so the method returns false; a future date gives
        /// a negative count and also false.
        /// </summary>
        public bool isVerifiedToday() {
            try {
                CLS_MAESTRA maestra = new CLS_MAESTRA {
                    ConnectionString = ConnectionString
                };
                // top 1 without ORDER BY lets the server pick which row's FHA_ALTA is read.
                string Sql = string.Format("select top 1 FHA_ALTA from ln69");
                    object Dt = SqlHelper.ExecuteScalar(Sql, ConnectionString);

                // A NULL or empty result counts as not verified today.
                if (Dt != null && !string.IsNullOrEmpty(Dt.ToString()) ) {
                    DateTime date = Convert.ToDateTime(Dt);
                    // Both sides are reduced to dates first, so the time of day does not affect
                    // the day count.
                    int days = (DateTime.Today - date.Date).Days;
                    if(days == 0)
                        return true;
                    return false; 
                }
                return false;
            }
            catch (Exception ex) {
                throw new Exception(string.Format("isVerifiedToday: {0}", ex.Message));
            }
        }
    }
}
