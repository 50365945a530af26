/*
 * Keeps the dbMetaDatos table in step with an incoming DataTable of metadata rows, and runs setup
 * and report queries against the same SQL Server database. InsertBulk drives a load: it filters
 * the input by FechaEmision, bulk-copies the matching rows into a staging table, then one
 * transactional SQL batch inserts only the staged rows whose UUID is not already in dbMetaDatos
 * for that date range, and the staging table is dropped. Every method reads the one
 * ConnectionString property, and dbMetaDatos must exist (CreateTable) before a load, since the
 * merge selects from it. GetCuadresResult and VerifyStoredProcedureBULKINSERTTOTABLES run SQL text
 * held in project resources.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
   public class CLS_dbMetadatos_DAL
    {
        /// <summary>
        /// Read at each call rather than captured, so setting it after construction redirects every
        /// later query and bulk copy.
        /// </summary>
        public string ConnectionString { get; set; }
        public CLS_dbMetadatos_DAL(string ConnectionString = "")
        {
            // An empty or whitespace-only argument falls back to the global system connection
            // string.
            if (!string.IsNullOrWhiteSpace(ConnectionString))
                this.ConnectionString = ConnectionString;
            else
                this.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
        }

        /// <summary>
        /// Matches any object named dbMetaDatos in sys.objects, whatever its type or schema.
        /// </summary>
        public bool VerifyTable()
        {
            try
            {
                var query = new StringBuilder();
                query.AppendLine("IF EXISTS(SELECT 1 FROM sys.objects WHERE name = 'dbMetaDatos') BEGIN");
                query.AppendLine("\tSELECT 1");
                query.AppendLine("END");
                query.AppendLine("ELSE BEGIN");
                query.AppendLine("\tSELECT 0");
                query.AppendLine("END");
                // The batch yields the int 1 or 0, which Convert.ToBoolean turns into true or
                // false.
                return Convert.ToBoolean(SqlHelper.ExecuteScalar(query.ToString(), ConnectionString));
            }
            catch (Exception)
            {
                // Any failure, including a failed connection, reads the same as a missing table.
                return false;
            }
        }

        public void CreateTable()
        {
            // Guarded by IF NOT EXISTS, so calling it again on an existing table does nothing.
            // ID_NUM_DOC is an identity key filled by the server.
            var query = "IF NOT EXISTS(SELECT 1 FROM sys.objects WHERE name = 'dbMetaDatos' ) ";
            query += "BEGIN ";
            query += "CREATE TABLE dbMetaDatos( ";
            query += "ID_NUM_DOC INT identity (1,1) PRIMARY KEY, ";
            query += "UUID nvarchar(40), ";
            query += "RFCEmisor nvarchar(30) , ";
            query += "NombreEmisor nvarchar(max) , ";
            query += "RfcReceptor nvarchar(30) , ";
            query += "NombreReceptor nvarchar(max) , ";
            query += "RfcPac nvarchar(30) , ";
            query += "FechaEmision datetime , ";
            query += "FechaCertificacionSat nvarchar(30) , ";
            query += "Monto float , ";
            query += "EfectoComprobante nvarchar(30) , ";
            query += "Estatus int , ";
            query += "FechaCancelacion nvarchar(30) , ";
            query += ") ";
            query += "end ";
            SqlHelper.ExecuteNonQuery(query, this.ConnectionString);
        }


        /// <summary>
        /// Column names here must stay equal to those in CreateTable, the BulkIns mappings and the
        /// merge SQL, since all of them address columns by name.
        /// </summary>
        private void CreateDataTableTemp(string NameTableTemp)
        {
            var query = "IF NOT EXISTS(SELECT 1 FROM sys.objects WHERE name = '" + NameTableTemp + "' ) ";
            query += "BEGIN ";
            query += "CREATE TABLE " + NameTableTemp + "( ";
            query += "ID_NUM_DOC INT identity (1,1) PRIMARY KEY, ";
            query += "UUID nvarchar(40), ";
            query += "RFCEmisor nvarchar(30) , ";
            query += "NombreEmisor nvarchar(max) , ";
            query += "RfcReceptor nvarchar(30) , ";
            query += "NombreReceptor nvarchar(max) , ";
            query += "RfcPac nvarchar(30) , ";
            query += "FechaEmision datetime , ";
            query += "FechaCertificacionSat nvarchar(30) , ";
            query += "Monto Float, ";
            query += "EfectoComprobante nvarchar(30) , ";
            query += "Estatus int , ";
            query += "FechaCancelacion nvarchar(30) , ";
            query += ") ";
            query += "end ";
            SqlHelper.ExecuteNonQuery(query, this.ConnectionString);
        }

        private void BulkIns(string tableName, DataTable dt)
        {
            using (var sqlBulk = new SqlBulkCopy(ConnectionString))
            {
                // Mapped by name, so the source DataTable must contain each of these twelve
                // columns. ID_NUM_DOC is left unmapped and gets its identity value from the
                // server.
                sqlBulk.ColumnMappings.Add("UUID", "UUID");
                sqlBulk.ColumnMappings.Add("RFCEmisor", "RFCEmisor");
                sqlBulk.ColumnMappings.Add("NombreEmisor", "NombreEmisor");
                sqlBulk.ColumnMappings.Add("RfcReceptor", "RfcReceptor");
                sqlBulk.ColumnMappings.Add("NombreReceptor", "NombreReceptor");
                sqlBulk.ColumnMappings.Add("RfcPac", "RfcPac");
                sqlBulk.ColumnMappings.Add("FechaEmision", "FechaEmision");
                sqlBulk.ColumnMappings.Add("FechaCertificacionSat", "FechaCertificacionSat");
                sqlBulk.ColumnMappings.Add("Monto", "Monto");
                sqlBulk.ColumnMappings.Add("EfectoComprobante", "EfectoComprobante");
                sqlBulk.ColumnMappings.Add("Estatus", "Estatus");
                sqlBulk.ColumnMappings.Add("FechaCancelacion", "FechaCancelacion");
                sqlBulk.DestinationTableName = tableName;
                // Sends all rows as a single batch; InsertBulk never calls this with zero rows.
                sqlBulk.BatchSize = dt.Rows.Count;
                sqlBulk.BulkCopyTimeout = 9999;
                sqlBulk.WriteToServer(dt);
                sqlBulk.Close();
            }
        }

        public void InsertBulk(DataTable tablaTemporal, DateTime StartDate, DateTime EndDate)
        {
            try
            {
                var nameTable = "dbMetadatosTemp";
                CreateDataTableTemp(nameTable);
                // Whole days are kept: from midnight of StartDate to 23:59:59 of EndDate. Input
                // rows outside that window are dropped without notice.
                DataRow[] Rows = tablaTemporal.Select("FechaEmision  >= #" + StartDate.ToString("MM/dd/yyyy 00:00:00") + "# AND FechaEmision <= #" + EndDate.ToString("MM/dd/yyyy 23:59:59") + "#");
                // CopyToDataTable throws when the filter matches no rows, so an empty range drops
                // the staging table and returns before it.
                if (Rows.Length == 0)
                {
                    DropTableTemp(nameTable);
                    return;
                }
                DataTable DT = Rows.CopyToDataTable();
                // The input table must carry a "No" column, or Remove throws and the load stops
                // before any bulk copy.
                DT.Columns.Remove("No");
                BulkIns(nameTable, DT);
                InsertNewMetadatos(nameTable, StartDate, EndDate);
                // Runs only when the merge call returns normally; a failed merge has already
                // dropped the staging table inside its SQL. If anything before the merge throws,
                // the table is left in place; CreateDataTableTemp's IF NOT EXISTS means the next
                // run reuses it.
                DropTableTemp(nameTable);

            }
            catch (Exception ex)
            {
                // Messages nest, so a merge failure reaches the caller as "InsertBulk():
                // insertNewMetadatos(): " followed by the SQL error text. Only the message text is
                // carried; the inner exception object is not attached.
                throw new Exception("InsertBulk(): " + ex.Message);
            }
        }
        private void InsertNewMetadatos(string nameTable, DateTime StartDate, DateTime EndDate)
        {
            try
            {
                var query = "BEGIN TRANSACTION [Tran1]";
                query += " ";
                query += " BEGIN TRY ";
                query += " ";
                // Snapshots the existing rows whose FechaEmision date falls in the window, so only
                // those are checked for matching UUIDs. A staged UUID stored outside the window is
                // inserted again.
                query += " select * into dbMDTemp from dbMetaDatos WHERE CONVERT(DATE, FechaEmision) between '" + StartDate.ToString("yyyyMMdd") + "' and '" + EndDate.ToString("yyyyMMdd") + "'";
                query += "insert into dbMetaDatos (UUID,RFCEmisor,NombreEmisor,RfcReceptor,NombreReceptor,RfcPac,FechaEmision,FechaCertificacionSat,Monto,EfectoComprobante,Estatus,fechacancelacion) ";
                query += "select Tm.UUID,Tm.RFCEmisor,Tm.NombreEmisor,Tm.RfcReceptor,Tm.NombreReceptor,Tm.RfcPac,Tm.FechaEmision,Tm.FechaCertificacionSat,Tm.Monto,Tm.EfectoComprobante,Tm.Estatus,Tm.fechacancelacion from dbMDTemp M ";
                // The right outer join keeps every staged row, and the IS NULL filter that follows
                // leaves only those with no existing match. Two staged rows sharing one new UUID
                // are both inserted.
                query += " right outer join " + nameTable + " Tm on m.UUID like TM.UUID ";
                query += " where M.UUID IS NULL";
                query += " ";
                query += "drop table dbMDTemp ";
                query += " COMMIT TRANSACTION [Tran1] ";
                query += " ";
                query += " END TRY ";
                query += " ";
                query += " BEGIN CATCH ";
                query += " ";
                // On failure the transaction is rolled back and both work tables are dropped here,
                // inside SQL. The original error is then raised again to the caller.
                query += " ROLLBACK TRANSACTION [Tran1] ";
                query += " drop table dbMDTemp ";
                query += " drop table " + nameTable + " ";
                query += " ;THROW; ";
                query += " ";
                query += " END CATCH   ";
                query += " ";
                // The whole string runs as one batch, so the snapshot, insert and drops share the
                // transaction opened at its start.
                SqlHelper.ExecuteNonQuery(query, this.ConnectionString,999);
            }
            catch (Exception ex)
            {
                throw new Exception("insertNewMetadatos(): " + ex.Message);
            }
        }
    
        /// <summary>
        /// For each filtered input row whose UUID appears among the stored rows in the date window,
        /// removes that UUID from dbMetaDatos. When the window holds no stored rows, nothing is
        /// looked up or deleted.
        /// </summary>
        private void DeleteMetaDatosDuplicados(DataTable tablaTemporal, DateTime StartDate, DateTime EndDate)
        {
            DataTable BDMetadatos = GetMetadatos(StartDate, EndDate);
            DataRow[] Rows = tablaTemporal.Select("FechaEmision  >= #" + StartDate.ToString("MM/dd/yyyy 00:00:00") + "# AND FechaEmision <= #" + EndDate.ToString("MM/dd/yyyy 23:59:59") + "#");
            if (BDMetadatos.Rows.Count > 0)
            {
                foreach (DataRow itemRow in Rows)
                {
                    // Doubling single quotes keeps a UUID containing an apostrophe valid inside
                    // the DataTable filter expression.
                    DataRow[] resultRows = BDMetadatos.Select("UUID = '" + itemRow["UUID"].ToString().Replace("'", "''") + "'");
                    if (resultRows.Count() > 0)
                    {
                        DeleteMeta(resultRows[0]["UUID"].ToString());
                    }
                }
            }
        }

        private void DeleteMeta(string Id_Num_Doc)
        {
            // The delete has no date condition, so every stored row with that UUID goes, in any
            // date range. A null argument becomes an empty pattern.
            var query = "delete dbmetadatos where UUID LIKE '" + (Id_Num_Doc ?? string.Empty).Replace("'", "''") + "'";
            SqlHelper.ExecuteNonQuery(query, this.ConnectionString);
        }

        private void DropTableTemp(string NameTableTemp)
        {
            // DROP TABLE without an existence check raises an error if the table is already gone.
            var query = " drop table " + NameTableTemp;
            SqlHelper.ExecuteNonQuery(query, this.ConnectionString);
        }
        private DataTable GetMetadatos(DateTime StartDate, DateTime EndDate)
        {
            // Converting FechaEmision to a date compares whole days, so both end dates are
            // inclusive.
            string query = "select *  from dbmetadatos M where (Convert(date,M.FechaEmision)) between '" + StartDate.ToString("yyyy/MM/dd") + "' and '" + EndDate.ToString("yyyy/MM/dd") + "' order by UUID";

            DataTable metadatos = SqlHelper.ExecuteDatatable(query, this.ConnectionString);
            return metadatos;
        }

        public DataTable GetCuadresResult(DateTime FechaInicial, DateTime FechaFinal, string RFC)
        {
            try
            {
                CLS_MAESTRA oMaestra = new CLS_MAESTRA();
                oMaestra.ConnectionString = this.ConnectionString;
                // The three resolved names replace the table placeholders in the Cuadres query
                // text.
                string namegMetadatosSAT = oMaestra.GetHeaderTableName("gMetadatosSAT");
                string namegPHPMetadatosSAT = oMaestra.GetHeaderTableName("gPHPMetadatosSAT");
                string nameSAT_CFDI_DIARIO = oMaestra.GetHeaderTableName("SAT_CFDI_Diario");
                string query1 = global::LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.Cuadres;
                // Dates are inserted as yyyy-MM-dd text; a null RFC becomes empty and its single
                // quotes are doubled.
                string query = query1.Replace("<SAT_CFDI_DIARIO>", nameSAT_CFDI_DIARIO).Replace("<gMetadatosSAT>", namegMetadatosSAT).Replace("<gPHPMetadatosSAT>", namegPHPMetadatosSAT).Replace("<FECHAINICIAL>", FechaInicial.ToString("yyyy-MM-dd")).Replace("<FECHAFINAL>", FechaFinal.ToString("yyyy-MM-dd")).Replace("<RFC>", (RFC ?? string.Empty).Replace("'", "''"));
                DataTable DT = SqlHelper.ExecuteDatatable(query, this.ConnectionString);
                // An empty result comes back as null rather than an empty table, so callers must
                // test for null.
                if (DT != null && DT.Rows.Count > 0)
                    return DT;
                else
                    return null;
            }
            catch (Exception)
            {
                throw;
            }
        }

        public void VerifyStoredProcedureBULKINSERTTOTABLES()
        {
            // Runs the stored script as CREATE on first use; once the procedure exists, the text
            // is changed to ALTER so the same script updates it.
            string query = global::LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.SP_BulkInsertToTables;
            if (VerifyIfStoredExists("SP_BULKINSERTTOTABLES"))
                query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            SqlHelper.ExecuteNonQuery(query, this.ConnectionString);

        }

        private bool VerifyIfStoredExists(string StoredName)
        {
            try
            {
                StringBuilder query = new StringBuilder();
                // Looks up sysobjects by name alone, so any object type with that name counts as
                // existing.
                query.AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" + StoredName + "') BEGIN");
                query.AppendLine("SELECT 1");
                query.AppendLine("END");
                query.AppendLine("ELSE BEGIN");
                query.AppendLine("SELECT 0");
                query.AppendLine("END");
                return Convert.ToBoolean(SqlHelper.ExecuteScalar(query.ToString(), this.ConnectionString));
            }
            catch (Exception ex)
            {
                // Only the message is kept; the original exception type and stack trace are not
                // passed on.
                throw new Exception(ex.Message);
            }
        }
    }

}
