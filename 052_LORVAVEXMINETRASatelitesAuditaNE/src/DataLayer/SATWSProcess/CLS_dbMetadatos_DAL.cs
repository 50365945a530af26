/*
 * Keeps a SQL Server table named dbMetaDatos of metadata records (UUID, issuer and receiver RFC
 * and name, amount, status, dates) and loads new rows into it. InsertBulk filters an in-memory
 * DataTable by issue date and bulk-copies the matching rows into a staging table. It then runs one
 * transactional batch that inserts only the staging rows whose UUID is not already stored for that
 * date range, and drops the staging table. Every method runs against the ConnectionString chosen
 * in the constructor. Other members check for and create the table and a stored procedure, and run
 * a reconciliation query built from an embedded resource template.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    public class CLS_dbMetadatos_DAL
    {
        public string ConnectionString { get; set; }
        /// <summary>
        /// An empty or whitespace-only argument falls back to CONFIG.SystemConnectionString, so
        /// calling with no argument targets that connection.
        /// </summary>
        public CLS_dbMetadatos_DAL(string ConnectionString = "")
        {
            if (!string.IsNullOrWhiteSpace(ConnectionString))
            {
                this.ConnectionString = ConnectionString;
            }
            else
            {
                this.ConnectionString = CONFIG.SystemConnectionString;
            }
        }

        /// <summary>
        /// Matches any sys.objects entry named dbMetaDatos, whatever its type or schema. Every
        /// exception is swallowed and reported as false, so false can also mean the query could not
        /// run.
        /// </summary>
        public bool VerifyTable()
        {
            try
            {
                StringBuilder sql = new StringBuilder();
                sql.AppendLine("IF EXISTS(SELECT 1 FROM sys.objects WHERE name = 'dbMetaDatos') BEGIN");
                sql.AppendLine("\tSELECT 1");
                sql.AppendLine("END");
                sql.AppendLine("ELSE BEGIN");
                sql.AppendLine("\tSELECT 0");
                sql.AppendLine("END");
                // The batch yields 1 or 0, which Convert.ToBoolean turns into true or false.
                return Convert.ToBoolean(SqlHelper.ExecuteScalar(sql.ToString(), ConnectionString));
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// The IF NOT EXISTS guard turns repeated calls into no-ops once an object of that name
        /// exists. Unlike VerifyTable, errors reach the caller.
        /// </summary>
        public void CreateTable()
        {
            SqlHelper.ExecuteNonQuery(
                   "IF NOT EXISTS(SELECT 1 FROM sys.objects WHERE name = 'dbMetaDatos' ) " +
                   "BEGIN " +
                   "CREATE TABLE dbMetaDatos( " +
                   "ID_NUM_DOC INT identity (1,1) PRIMARY KEY, " +
                   "UUID nvarchar(40), " +
                   "RFCEmisor nvarchar(30) , " +
                   "NombreEmisor nvarchar(max) , " +
                   "RfcReceptor nvarchar(30) , " +
                   "NombreReceptor nvarchar(max) , " +
                   "RfcPac nvarchar(30) , " +
                   "FechaEmision datetime , " +
                   "FechaCertificacionSat nvarchar(30) , " +
                   "Monto float , " +
                   "EfectoComprobante nvarchar(30) , " +
                   "Estatus int , " +
                   "FechaCancelacion nvarchar(30) , " +
                   ") " +
                   "end "
                   , ConnectionString);
        }

        /// <summary>
        /// The columns match dbMetaDatos, so the INSERT ... SELECT in InsertNewMetadatos lines up.
        /// The name is pasted into the SQL text and must be a plain table identifier.
        /// </summary>
        private void CreateDataTableTemp(string NameTableTemp)
        {
            SqlHelper.ExecuteNonQuery(
                    "IF NOT EXISTS(SELECT 1 FROM sys.objects WHERE name = '" + NameTableTemp + "' ) " +
                    "BEGIN " +
                    "CREATE TABLE " + NameTableTemp + "( " +
                    "ID_NUM_DOC INT identity (1,1) PRIMARY KEY, " +
                    "UUID nvarchar(40), " +
                    "RFCEmisor nvarchar(30) , " +
                    "NombreEmisor nvarchar(max) , " +
                    "RfcReceptor nvarchar(30) , " +
                    "NombreReceptor nvarchar(max) , " +
                    "RfcPac nvarchar(30) , " +
                    "FechaEmision datetime , " +
                    "FechaCertificacionSat nvarchar(30) , " +
                    "Monto Float, " +
                    "EfectoComprobante nvarchar(30) , " +
                    "Estatus int , " +
                    "FechaCancelacion nvarchar(30) , " +
                    ") " +
                    "end "
                    , ConnectionString);
        }

        /// <summary>
        /// Opens its own connection and sends only the twelve mapped columns, so ID_NUM_DOC is
        /// filled by the identity. The mappings are by name, so dt must contain every one of these
        /// columns.
        /// </summary>
        private void BulkIns(string tableName, DataTable dt)
        {
            using (SqlBulkCopy bulkCopy = new SqlBulkCopy(ConnectionString))
            {
                bulkCopy.ColumnMappings.Add("UUID", "UUID");
                bulkCopy.ColumnMappings.Add("RFCEmisor", "RFCEmisor");
                bulkCopy.ColumnMappings.Add("NombreEmisor", "NombreEmisor");
                bulkCopy.ColumnMappings.Add("RfcReceptor", "RfcReceptor");
                bulkCopy.ColumnMappings.Add("NombreReceptor", "NombreReceptor");
                bulkCopy.ColumnMappings.Add("RfcPac", "RfcPac");
                bulkCopy.ColumnMappings.Add("FechaEmision", "FechaEmision");
                bulkCopy.ColumnMappings.Add("FechaCertificacionSat", "FechaCertificacionSat");
                bulkCopy.ColumnMappings.Add("Monto", "Monto");
                bulkCopy.ColumnMappings.Add("EfectoComprobante", "EfectoComprobante");
                bulkCopy.ColumnMappings.Add("Estatus", "Estatus");
                bulkCopy.ColumnMappings.Add("FechaCancelacion", "FechaCancelacion");
                bulkCopy.DestinationTableName = tableName;
                // The batch size equals the row count, so all rows go in one batch. InsertBulk
                // returns early on an empty filter, so the count here is at least 1.
                bulkCopy.BatchSize = dt.Rows.Count;
                // The timeout is in seconds.
                bulkCopy.BulkCopyTimeout = 9999;
                bulkCopy.WriteToServer(dt);
                bulkCopy.Close();
            }
        }

        /// <summary>
        /// The filter compares whole days: the literal 00:00:00 and 23:59:59 in the formats ignore
        /// the times passed in, so a start at 14:30 still includes rows from midnight of that day.
        /// Any failure is rethrown as a plain Exception that keeps only the prefixed message.
        /// </summary>
        public void InsertBulk(DataTable tablaTemporal, DateTime StartDate, DateTime EndDate)
        {
            try
            {
                // The name is fixed, and creation is guarded by IF NOT EXISTS, so an existing
                // table with this name is reused rather than replaced.
                string TableNameTemp = "dbMetadatosTemp";
                //FILTER THE DATATABLE BY RANGE DATE
                DataRow[] Rows = tablaTemporal.Select("FechaEmision  >= #" + StartDate.ToString("MM/dd/yyyy 00:00:00") + "# AND FechaEmision <= #" + EndDate.ToString("MM/dd/yyyy 23:59:59") + "#");
                // CopyToDataTable throws on no rows, so an empty range ends before the staging table is created.
                if (Rows.Length == 0)
                {
                    return;
                }
                //CREATE THE TEMP TABLE
                CreateDataTableTemp(TableNameTemp);
                // CopyToDataTable gives a new table with the source schema holding only the
                // filtered rows.
                DataTable dt = Rows.CopyToDataTable();
                // The source table must have a "No" column, or Remove throws and InsertBulk
                // reports the error.
                dt.Columns.Remove("No");

                //INSERT THE DATATABLE INTO THE SQL TEMP TABLE
                BulkIns(TableNameTemp, dt);
                //INSERT INTO METADATOS TABLE ONLY THE NEW RECORDS
                InsertNewMetadatos(TableNameTemp, StartDate, EndDate);
                //REMOVE THE TEMP TABLE
                DropTableTemp(TableNameTemp);
            }
            catch (Exception ex)
            {

                throw new Exception("InsertBulk(): " + ex.Message);
            }
        }

        /// <summary>
        /// Everything runs as one batch inside a transaction. The stored rows for the range are
        /// copied into dbMDTemp. The staging table is right-joined to that copy on UUID, and only
        /// unmatched rows are kept. For example, if A and B are stored for the range and staging
        /// holds B and C, only C is inserted. A staging UUID stored outside the date range is not
        /// matched and is inserted again.
        /// </summary>
        private void InsertNewMetadatos(string nameTable, DateTime StartDate, DateTime EndDate)
        {
            try
            {

                string sql = "BEGIN TRANSACTION [Tran1]";
                sql += " ";
                sql += " BEGIN TRY ";
                sql += " ";
                // The yyyyMMdd form has no separators, and CONVERT(DATE, ...) drops the time, so
                // both ends of the range count as whole days.
                sql += " select * into dbMDTemp from dbMetaDatos WHERE CONVERT(DATE, FechaEmision) between '" + StartDate.ToString("yyyyMMdd") + "' and '" + EndDate.ToString("yyyyMMdd") + "'";
                sql += "insert into dbMetaDatos (UUID,RFCEmisor,NombreEmisor,RfcReceptor,NombreReceptor,RfcPac,FechaEmision,FechaCertificacionSat,Monto,EfectoComprobante,Estatus,fechacancelacion) ";
                sql += "select Tm.UUID,Tm.RFCEmisor,Tm.NombreEmisor,Tm.RfcReceptor,Tm.NombreReceptor,Tm.RfcPac,Tm.FechaEmision,Tm.FechaCertificacionSat,Tm.Monto,Tm.EfectoComprobante,Tm.Estatus,Tm.fechacancelacion from dbMDTemp M ";
                // With no wildcard characters in a UUID, LIKE acts as equality. A UUID containing
                // %, _ or [ would match by pattern.
                sql = sql + " right outer join " + nameTable + " Tm on m.UUID like TM.UUID ";
                sql += " where M.UUID IS NULL";
                sql += " ";
                sql += "drop table dbMDTemp ";
                sql += " COMMIT TRANSACTION [Tran1] ";
                sql += " ";
                sql += " END TRY ";
                sql += " ";
                sql += " BEGIN CATCH ";
                sql += " ";
                sql += " ROLLBACK TRANSACTION [Tran1] ";
                sql += " drop table dbMDTemp ";
                // On failure the staging table is dropped here as well, and the original error is
                // raised again, so InsertBulk skips its DropTableTemp call and reports the cause.
                sql = sql + " drop table " + nameTable + " ";
                sql += " ;THROW; ";
                sql += " ";
                sql += " END CATCH   ";
                sql += " ";

                SqlHelper.ExecuteNonQuery(sql, ConnectionString, 999);

            }
            catch (Exception ex)
            {
                // Rewraps with the method name, keeping only the message text, including the error
                // raised again by THROW.
                throw new Exception("insertNewMetadatos(): " + ex.Message);
            }
        }

        /// <summary>
        /// For each in-range row of tablaTemporal whose UUID also appears among the stored rows for
        /// that range, deletes that UUID from dbMetaDatos, one statement per match. If nothing is
        /// stored for the range, nothing is deleted.
        /// </summary>
        private void DeleteMetaDatosDuplicados(DataTable tablaTemporal, DateTime StartDate, DateTime EndDate)
        {
            DataTable dbMetaRegistrados = GetMetadatos(StartDate, EndDate);

            DataRow[] rows = tablaTemporal.Select("FechaEmision  >= #" + StartDate.ToString("MM/dd/yyyy 00:00:00") + "# AND FechaEmision <= #" + EndDate.ToString("MM/dd/yyyy 23:59:59") + "#");
            if (dbMetaRegistrados.Rows.Count > 0)
            {
                foreach (var v in rows)
                {
                    // The UUID is placed inside a quoted DataTable filter expression, so it is
                    // matched exactly within the in-memory rows.
                    DataRow[] rowsToDelete = dbMetaRegistrados.Select("UUID = '" + v["UUID"].ToString() + "'");
                    if (rowsToDelete.Count() > 0)
                    {
                        DeleteMeta(rowsToDelete[0]["UUID"].ToString());

                    }

                }
            }

        }

        /// <summary>
        /// Despite the parameter name, the match is on UUID, and every row with that UUID is
        /// deleted. A null argument becomes an empty string, which matches only empty UUIDs.
        /// </summary>
        private void DeleteMeta(string Id_Num_Doc)
        {
            using (SqlConnection connection = new SqlConnection(ConnectionString))
            using (SqlCommand command = new SqlCommand("delete dbmetadatos where UUID LIKE @UUID", connection))
            {
                command.Parameters.AddWithValue("@UUID", (object)Id_Num_Doc ?? string.Empty);
                connection.Open();
                command.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// There is no existence guard, so this throws if the table is already gone, for example
        /// after the CATCH branch in InsertNewMetadatos has dropped it.
        /// </summary>
        private void DropTableTemp(string NameTableTemp)
        {
            SqlHelper.ExecuteNonQuery(" drop table " + NameTableTemp, ConnectionString);
        }

        private DataTable GetMetadatos(DateTime StartDate, DateTime EndDate)
        {
            // Returns every stored row whose issue date, without the time, falls inclusively in
            // the range, sorted by UUID.
            return SqlHelper.ExecuteDatatable("select *  from dbmetadatos M where (Convert(date,M.FechaEmision)) between '" + StartDate.ToString("yyyy/MM/dd") + "' and '" + EndDate.ToString("yyyy/MM/dd") + "' order by UUID", ConnectionString);

        }

        /// <summary>
        /// Resolves three table names through CLS_MAESTRA.GetHeaderTableName and substitutes them,
        /// the dates and the RFC into the placeholders of Resources.Cuadres before running it.
        /// Returns null, not an empty table, when no rows come back.
        /// </summary>
        public DataTable GetCuadresResult(DateTime FechaInicial, DateTime FechaFinal, string RFC)
        {
            try
            {
                CLS_MAESTRA objMaster = new CLS_MAESTRA() {
                    ConnectionString =  ConnectionString

                };



                string gMetadatosSAT = objMaster.GetHeaderTableName("gMetadatosSAT");
                string gPHPMetadatosSAT = objMaster.GetHeaderTableName("gPHPMetadatosSAT");
                string SAT_CFDI_DIARIO = objMaster.GetHeaderTableName("SAT_CFDI_Diario");

                // Single quotes in the RFC are doubled so it can sit inside a quoted SQL literal.
                // A null RFC makes Replace remove the <RFC> placeholder entirely.
                DataTable dt = SqlHelper.ExecuteDatatable(Resources.Cuadres.ToString().Replace("<SAT_CFDI_DIARIO>", SAT_CFDI_DIARIO).Replace("<gMetadatosSAT>", gMetadatosSAT).Replace("<gPHPMetadatosSAT>", gPHPMetadatosSAT).Replace("<FECHAINICIAL>", FechaInicial.ToString("yyyy-MM-dd")).Replace("<FECHAFINAL>", FechaFinal.ToString("yyyy-MM-dd")).Replace("<RFC>", RFC?.Replace("'", "''")), ConnectionString);

                if (dt != null && dt.Rows.Count > 0)
                {
                    return dt;
                }
                else
                {
                    return null;
                }
            }
            catch (Exception)
            {
                
                // A bare throw keeps the original exception and its stack trace.
                throw;
            }

        }

        /// <summary>
        /// Installs the procedure from the embedded script, or updates it if it already exists. In
        /// that case every case-sensitive occurrence of "CREATE PROCEDURE" in the script becomes
        /// "ALTER PROCEDURE".
        /// </summary>
        public void VerifyStoredProcedureBULKINSERTTOTABLES()
        {
            string storedQuery = Resources.SP_BulkInsertToTables.ToString();


            if (VerifyIfStoredExists("SP_BULKINSERTTOTABLES"))
            {

                storedQuery = storedQuery.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }
            SqlHelper.ExecuteNonQuery(storedQuery, ConnectionString);

        }

        /// <summary>
        /// Checks sysobjects by name only. Unlike VerifyTable, a failed query is not reported as
        /// false: it is rethrown as a new Exception carrying only the message.
        /// </summary>
        private bool VerifyIfStoredExists(string StoredName)
        {

            try
            {
                StringBuilder sql = new StringBuilder();
                sql.AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" + StoredName + "') BEGIN");
                sql.AppendLine("SELECT 1");
                sql.AppendLine("END");
                sql.AppendLine("ELSE BEGIN");
                sql.AppendLine("SELECT 0");
                sql.AppendLine("END");

                return Convert.ToBoolean(SqlHelper.ExecuteScalar(sql.ToString(), ConnectionString));


            }
            catch (Exception ex)
            {

                throw new Exception(ex.Message);
            }

        }
    }
}
