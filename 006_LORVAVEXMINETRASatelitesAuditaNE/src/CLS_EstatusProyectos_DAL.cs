using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// The state of each company of the multi-company monitor (xANC750010): what its databases hold, read on the
    /// server of the project's system database, and the consolidated copy of those summaries, kept in the corporate
    /// database (GLOBAL.CONFIG_CORP) when one is configured.
    /// </summary>
    public class CLS_EstatusProyectos_DAL
    {
        private const string SinUso = "MODULO SIN USO";

        /// <summary>The connection to another database of the system database's server.</summary>
        private static string Database(string Name)
        {
            return new SqlConnectionStringBuilder(GLOBAL.CONFIG.SystemConnectionString) { InitialCatalog = Name }.ConnectionString;
        }

        /// <summary>The header table of a book of that database, or null when the database has no such table.</summary>
        private static string BookTable(string ConnectionString, string BookName)
        {
            string table = new CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
            return SqlHelper.TableExists(table, ConnectionString) ? table : null;
        }

        /// <summary>The latest value of a column of a book, as text; SinUso when the book has no table or no rows.</summary>
        private static string Latest(string ConnectionString, string BookName, string Column, string Condition = "")
        {
            string table = BookTable(ConnectionString, BookName);
            if (table == null) return SinUso;
            object value = SqlHelper.ExecuteScalar(string.Format("SELECT MAX([{0}]) FROM [{1}] WHERE [Num_Doc] > 0 {2}", Column, table, Condition), ConnectionString);
            return value == null || value == DBNull.Value ? SinUso : Convert.ToDateTime(value).ToString("yyyy-MM-dd");
        }

        /// <summary>
        /// One row for the company of the eBook database EbookDB: its RFC and name, whether Estuder (EstuderBD) has
        /// the mail server configured, when its FIEL expires and the date of the last record of each module.
        /// </summary>
        public DataTable Resumen(string EbookDB, string EstuderBD)
        {
            string cs = Database(EbookDB);
            var company = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL { ConnectionString = cs }.GetCompaniaInfo();
            string estuder = Database(EstuderBD);
            object smtp = SqlHelper.TableExists("dbCONFIG99", estuder) ? SqlHelper.ExecuteScalar("SELECT MAX([SmtpServer]) FROM [dbCONFIG99]", estuder) : null;
            string fiel = Latest(cs, "Aud_FielTemporal", "ValidoHasta");

            DataTable dt = new DataTable("Estatus");
            foreach (string column in new[] { "BD", "BDNAME", "BDNAME1", "RFC", "RAZONSOCIAL", "CORREO", "FIELVigencia", "CSDVigencia", "AUDITANET", "GUARDATA",
                "ARTICULO69", "ARTICULO69B", "CANCELANET", "CONTANET", "PagosErpProveedor", "PagosErpCliente" })
                dt.Columns.Add(column);
            dt.Rows.Add(EbookDB, EbookDB, EstuderBD, company?.Rfc ?? "", company?.RazonSocial ?? "",
                string.IsNullOrWhiteSpace(Convert.ToString(smtp)) ? "SIN CONFIGURAR" : smtp.ToString(),
                fiel == SinUso ? "SIN FIEL" : fiel,
                // the company's seal certificate is the issuing satellite's, not in these books
                "SIN SELLO DIGITAL",
                Latest(cs, "gMaestraSAT", "FHA_ALTA"), Latest(cs, "gMaestra", "FHA_ALTA"),
                Latest(cs, "RFCArticulo69", "FHA_ALTA"), Latest(cs, "RFCArticulo69B", "FHA_ALTA"),
                Latest(cs, "eFactCancelacion", "FHA_ALTA"), Latest(cs, "gMaestra", "FechaGeneracionPoliza"),
                Latest(cs, "PagosERP", "FechaRegistro", "AND [OrigenComprobante] = 'P'"), Latest(cs, "PagosERP", "FechaRegistro", "AND [OrigenComprobante] = 'C'"));
            return dt;
        }

        /// <summary>
        /// Rows of a book counted by year and month of a date column and by the expressions of Groups (named in
        /// Columns), each with the company's name (Empresa); empty when the book has no table.
        /// </summary>
        private static DataTable Counts(string EbookDB, string BookName, string DateColumn, string Columns, string Groups, string Condition = "")
        {
            string cs = Database(EbookDB);
            string table = BookTable(cs, BookName);
            if (table == null) return new DataTable();
            var company = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL { ConnectionString = cs }.GetCompaniaInfo();
            string sql = string.Format("SELECT @Empresa AS Empresa, YEAR([{0}]) AS ANIO, MONTH([{0}]) AS MES, {1}, COUNT(*) AS CANTIDAD FROM [{2}] WHERE [Num_Doc] > 0 {3} "
                + "GROUP BY YEAR([{0}]), MONTH([{0}]){4} ORDER BY ANIO, MES", DateColumn, Columns, table, Condition, string.IsNullOrEmpty(Groups) ? "" : ", " + Groups);
            return SqlHelper.ExecuteDatatable(sql, new Hashtable { { "@Empresa", company?.RazonSocial ?? EbookDB } }, cs, 0);
        }

        private static string Status(string CancelledColumn)
        {
            return string.Format("CASE WHEN ISNULL([{0}], 0) = 0 THEN 'Vigente' ELSE 'Cancelado' END", CancelledColumn);
        }

        private const string Errors = "CASE WHEN ISNULL([HasError], 0) = 0 THEN 'Correcto' ELSE 'Con error' END";

        /// <summary>AuditaNET: the CFDI downloaded from the SAT by month, status, origin and kind.</summary>
        public DataTable ResumenAud(string EbookDB)
        {
            return Counts(EbookDB, "gMaestraSAT", "FechaFacturacionSAT", Status("CanceladoSAT") + " AS Estatus, [OrigenSAT] AS ORIGENSAT, [TipoComprobanteSAT] AS TIPOCOMPROBANTESAT",
                Status("CanceladoSAT") + ", [OrigenSAT], [TipoComprobanteSAT]");
        }

        /// <summary>Guardata: the CFDI imported by month, status and origin.</summary>
        public DataTable ResumenGuardata(string EbookDB)
        {
            return Counts(EbookDB, "gMaestra", "FechaFacturacion", Status("Cancelado") + " AS Estatus, [Origen] AS ORIGEN", Status("Cancelado") + ", [Origen]");
        }

        /// <summary>The ERP's payments to suppliers by month and status.</summary>
        public DataTable ResumenProveedores(string EbookDB)
        {
            return Counts(EbookDB, "PagosERP", "FechaPago", Errors + " AS Estatus", Errors, "AND [OrigenComprobante] = 'P'");
        }

        /// <summary>The ERP's payments from clients by month and status.</summary>
        public DataTable ResumenClientes(string EbookDB)
        {
            return Counts(EbookDB, "PagosERP", "FechaPago", Errors + " AS Estatus", Errors, "AND [OrigenComprobante] = 'C'");
        }

        /// <summary>CancelaNET: the cancellations requested by month.</summary>
        public DataTable ResumenCanc(string EbookDB)
        {
            return Counts(EbookDB, "eFactCancelacion", "FHA_ALTA", "'Cancelacion' AS Estatus", null);
        }

        /// <summary>Contanet: the CFDI whose accounting entry was made, by month of the entry.</summary>
        public DataTable ResumenPolizas(string EbookDB)
        {
            return Counts(EbookDB, "gMaestra", "FechaGeneracionPoliza", "'Poliza generada' AS Estatus", null, "AND [PolizaGenerada] = 1");
        }

        /// <summary>The consolidated copy of one summary.</summary>
        public DataTable ResumenConsolidado(string TableName)
        {
            string cs = GLOBAL.CONFIG_CORP.DbMinetraConnectionString;
            return SqlHelper.TableExists(TableName, cs) ? SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM [{0}]", TableName), cs) : new DataTable(TableName);
        }

        /// <summary>Whether the consolidated copy can be kept: a corporate database is configured and answers.</summary>
        public bool existConsolidado()
        {
            return GLOBAL.CONFIG_CORP != null && SqlHelper.VerifyDatabaseConnection(GLOBAL.CONFIG_CORP.DbMinetraConnectionString);
        }

        /// <summary>
        /// Replaces the consolidated copy TableName with the rows of dt (creating its table, with one text column per
        /// column of dt, the first time).
        /// </summary>
        public void InsertBulk(ref DataTable Data, DataTable dt, string TableName)
        {
            string cs = GLOBAL.CONFIG_CORP.DbMinetraConnectionString;
            if (!SqlHelper.TableExists(TableName, cs))
            {
                var columns = new System.Collections.Generic.List<string>();
                foreach (DataColumn column in dt.Columns) columns.Add(string.Format("[{0}] NVARCHAR(MAX) NULL", column.ColumnName));
                SqlHelper.ExecuteNonQuery(string.Format("CREATE TABLE [{0}] ({1})", TableName, string.Join(", ", columns)), cs);
            }
            SqlHelper.ExecuteNonQuery(string.Format("DELETE FROM [{0}]", TableName), cs);
            using (var bulk = new SqlBulkCopy(cs) { DestinationTableName = TableName })
            {
                foreach (DataColumn column in dt.Columns) bulk.ColumnMappings.Add(column.ColumnName, column.ColumnName);
                bulk.WriteToServer(dt);
            }
        }
    }
}
