/*
 * Reloads four default catalog books into their SQL Server header tables. DownloadDefaultCatalogs
 * takes each catalog's default DataTable and hands it to SaveCatalog. SaveCatalog looks up the
 * book's header table and id, empties the table, and builds rows stamped with book id, today's
 * date and user. It then bulk-copies those rows and calls UpdateBulk to renumber documents and set
 * the book's next folio. The header table name is looked up again from BookName in each helper.
 */
using System;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public class CLS_InstallBooksDefaultService_BAL
    {
        private string _ConnectionString;
        /// <summary>
        /// A null, empty or whitespace value falls back to the global system connection string, so
        /// the constructor's default of "" uses that global setting.
        /// </summary>
        public string ConnectionString { get { return !string.IsNullOrWhiteSpace(_ConnectionString) ? _ConnectionString : PROCNASA.GLOBAL.CONFIG.SystemConnectionString; } set { _ConnectionString = value; } }

        public CLS_InstallBooksDefaultService_BAL(string ConnectionString = "")
        {
            this.ConnectionString = ConnectionString;
        }

        /// <summary>
        /// Catalogs are saved one after another; if one throws, the rest are skipped while earlier
        /// ones stay saved.
        /// </summary>
        public void DownloadDefaultCatalogs()
        {
            try
            {
                SaveCatalog("rutasolicitudes", new SATProcessCore.BusinessLayer.SATWSProcess.CLS_rutasolicitudesBAL("").GetDefaultData()); 
                SaveCatalog("Accion", new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_AccionBAL("").GetDefaultData()); 
                SaveCatalog("Estatus", new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_EstatusBAL("").GetDefaultData());
                SaveCatalog("CodigoDeErrores", new SATProcessCore.BusinessLayer.CLS_Codigo_De_ErroresBAL().GetDefaultData());
            }
            catch (Exception)
            {
                throw;
            }
        }

        private void SaveCatalog(string BookName, System.Data.DataTable data)
        {
            try
            {
                // Null data returns before truncation, so that book's existing rows are kept.
                if (data == null)
                    return;

                string tableHeader = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
                // The query runs after truncation, so Fill returns no rows and gives dtSearch only
                // the table's columns. The command builder also derives its commands from this
                // SELECT.
                string sql = "SELECT * FROM " + tableHeader + " WHERE NUM_DOC >= 0";
                int bookId = new CoreFoundation.eBook.BusinessLayer.CLS_Book { ConnectionString = ConnectionString }.GetBook(BookName).Id;
                // Formats today's date as a short date and parses it back, giving midnight of the
                // current day.
                DateTime defaultDate = Convert.ToDateTime(DateTime.Now.ToShortDateString());

                // The truncation runs on its own connection and is not part of the shared ebook
                // transaction that UpdateBulk may use.
                TruncateData(BookName);

                System.Data.SqlClient.SqlDataAdapter SqlDaServerLocal = new System.Data.SqlClient.SqlDataAdapter(sql, this.ConnectionString);

                using (System.Data.SqlClient.SqlCommandBuilder SqlCmdBuilderServerLocal = new System.Data.SqlClient.SqlCommandBuilder(SqlDaServerLocal))
                {
                    SqlCmdBuilderServerLocal.QuotePrefix = "[";
                    SqlCmdBuilderServerLocal.QuoteSuffix = "]";

                    SqlDaServerLocal.InsertCommand = SqlCmdBuilderServerLocal.GetInsertCommand(true);
                    SqlDaServerLocal.UpdateCommand = SqlCmdBuilderServerLocal.GetUpdateCommand(true);
                    SqlDaServerLocal.DeleteCommand = SqlCmdBuilderServerLocal.GetDeleteCommand(true);
       
                    System.Data.DataTable dtSearch = new System.Data.DataTable("Search");
                    SqlDaServerLocal.Fill(dtSearch);

                    foreach (System.Data.DataRow rowHeader in data.Rows)
                    {
                        var dr = dtSearch.NewRow();

                        dr["CVE_BLOQ"] = bookId;
                        // Zero is a placeholder; UpdateBulk later copies CVE_ENC into NUM_DOC.
                        dr["NUM_DOC"] = 0;
                        dr["FHA_ALTA"] = defaultDate;
                        dr["USUARIO"] = "LORVAVEX";

                        // A source row whose last column is null or whitespace is skipped
                        // entirely; DBNull converts to an empty string, so it counts as blank.
                        if (!string.IsNullOrWhiteSpace(rowHeader[rowHeader.Table.Columns.Count - 1].ToString()))
                        {
                            // Columns are copied by name, so every source column must exist in the
                            // header table or the indexer throws. Because this runs after the
                            // defaults, a source column named CVE_BLOQ, NUM_DOC, FHA_ALTA or
                            // USUARIO overwrites the stamped value.
                            foreach (System.Data.DataColumn column in rowHeader.Table.Columns)
                            {
                                if (string.IsNullOrWhiteSpace(rowHeader[column.ColumnName].ToString()))
                                    dr[column.ColumnName] = DBNull.Value;
                                else
                                    dr[column.ColumnName] = rowHeader[column.ColumnName];
                            }

                            dtSearch.Rows.Add(dr);
                            System.Threading.Thread.Sleep(1);
                        }
                    }

                    // With no column mappings, SqlBulkCopy matches columns by position. dtSearch's
                    // columns come from SELECT *, so they follow the table's order.
                    BulkIns(BookName, dtSearch);
                    UpdateBulk(BookName);
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        private void UpdateBulk(string BookName)
        {
            string tableHeader = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
            int bloqId = new CoreFoundation.eBook.BusinessLayer.CLS_Book { ConnectionString = ConnectionString }.GetBook(BookName).Id;

            var sbInstruction = new StringBuilder();
            // If the copied rows have CVE_ENC values 1 through 5, NUM_DOC becomes 1 through 5 and
            // FOL_ACT becomes 6. If the table is empty, MAX is NULL and FOL_ACT is set to NULL.
            sbInstruction.AppendLine("UPDATE " + tableHeader + " SET NUM_DOC = CVE_ENC");
            sbInstruction.AppendLine(string.Format("UPDATE dbCONF_BLOQ SET FOL_ACT = (SELECT MAX(NUM_DOC) + 1 FROM {0}) WHERE CVE_BLOQ = {1}", tableHeader, bloqId));
            string sql = sbInstruction.ToString();

            // When a shared ebook transaction exists, both UPDATE statements run inside it on that
            // transaction's connection. Otherwise they run on a new connection that is closed
            // afterwards.
            System.Data.SqlClient.SqlTransaction trx = PROCNASA.DataAccess.SqlHelper.CHKConnections?.TransactionEbook;
            if (trx != null)
            {
                System.Data.SqlClient.SqlConnection Conne = PROCNASA.DataAccess.SqlHelper.CHKConnections.TransactionEbook.Connection;
                new System.Data.SqlClient.SqlCommand(sql, Conne, trx).ExecuteNonQuery();
            }
            else
            {
                var con = new System.Data.SqlClient.SqlConnection() { ConnectionString = this.ConnectionString };
                using (con)
                {
                    con.Open();
                    new System.Data.SqlClient.SqlCommand(sql, con).ExecuteNonQuery();
                }
            }
        }

        private void BulkIns(string BookName, System.Data.DataTable dt)
        {
            string tableHeader = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
            // The bulk copy opens its own connection from the connection string, separate from any
            // shared transaction.
            using (System.Data.SqlClient.SqlBulkCopy bulkCopy = new System.Data.SqlClient.SqlBulkCopy(this.ConnectionString))
            {
                bulkCopy.DestinationTableName = tableHeader;
                bulkCopy.WriteToServer(dt);
                bulkCopy.Close();
            }
        }

        private void TruncateData(string BookName)
        {
            string tableHeader = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
            var con = new System.Data.SqlClient.SqlConnection { ConnectionString = this.ConnectionString };

            using (con)
            {
                var cmd = con.CreateCommand();
                // TRUNCATE removes every row in the header table; the table name is inserted
                // directly into the SQL text.
                cmd.CommandText = "TRUNCATE TABLE " + tableHeader;

                con.Open();
                cmd.ExecuteNonQuery();
            }
        }
    }
}
