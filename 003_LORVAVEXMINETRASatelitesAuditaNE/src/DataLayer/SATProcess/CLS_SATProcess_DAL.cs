/*
 * Reads and updates the SATProcess tracking tables (process rows, the CFDIs found for a process in
 * SATProcessCFDI, and cancellations in SATProcessCANC) by building SQL text and running it through
 * SqlHelper, and it stages imported CFDIs in in-memory DataTables before bulk-copying them. The
 * static methods follow one process: they create it, store its cookie and comments, set its finish
 * flags, and mark each CFDI as downloaded or imported. The URL column carries "Descargado:" and
 * "|Importado:" notes that later queries filter on. The instance members run an import: BooksList
 * holds one DataTable per destination, each BuildDataSATBooks call adds one document's rows
 * numbered by the Id counters, and InsertBooksSAT then shifts those numbers by folios from
 * CLS_gMaestraSAT_DAL and bulk-copies every table. InsertBitacoraSAT shifts and writes the log
 * table the same way, and every query goes to GLOBAL.CONFIG.CONN_STRING_BOOK except InsertTable,
 * which uses the caller's connection.
 */
using System;
using System.Data;
using System.Reflection;
using System.Data.SqlClient;

using System.Linq;
using System.Collections.Generic;

using eUtilities = LORVAVEX.MINETRA.CoreFoundation.Utilidades;

using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.Environment;

using eBookDA = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using eBookOP = LORVAVEX.MINETRA.CoreFoundation.eBOOK.Operations;

using eBookSTRLib = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.STRLib;
using eBookOF = LORVAVEX.MINETRA.CoreFoundation.eBOOK.OperationFlows;

using eTasaCero = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.BachtchOperations.TasaCero;

using LORVAVEX.MINETRA.CoreFunctions.eBOOK;

using LORVAVEX.EVRERA.DataAccess;

using LORVAVEX.MINETRA.Satelites.Facturak.Entity;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

using eEntity = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess
{
    /// <summary>
    /// The class combines static helpers keyed by a process id with per-instance import state. No
    /// member takes a lock: the counters and the DataTables in BooksList are plain members that
    /// each build call changes in place.
    /// </summary>
    public class CLS_SATProcess_DAL
    {
        #region - Constans Tables Export Process -

        /// <summary>
        /// Name of the process table. The status methods below filter it by ProcessId;
        /// GetEntiyObject(int) spells the same name literally in its query.
        /// </summary>
        public const string ProcessTableName = "SATProcess";
        /// <summary>
        /// Bulk-copy destination of InsertCANC; no other method here reads or writes this table.
        /// </summary>
        public const string CANCTableName = "SATProcessCANC";
        /// <summary>
        /// Table of the CFDIs found for a process. Its SessionId column holds the ProcessId, and
        /// that link is how SetEndTimeToProcces counts a process's found, downloaded and imported
        /// rows.
        /// </summary>
        public const string CFDITableName = "SATProcessCFDI";

        #endregion - Constans Tables Export Process -

        #region - General Methods -

        // FUNCIONES DEL PROCESO DE EXPORTACIÓN DE ARCHIVOS XML DEL SAT //

        public static eEntity.CLS_SATProcess_Info GetEntiyObject(int Id)
        {
            // top 1 returns at most one row even if ProcessId were repeated, and the int id is
            // written into the text as a plain number.
            string Select = string.Format("select top 1 * from SATProcess where ProcessId={0}", Id);

            // There is no try/catch here, so a failing query reaches the caller, including callers
            // that come through CanRetryProcess.
            DataTable dt = SqlHelper.ExecuteDatatable(Select, GLOBAL.CONFIG.CONN_STRING_BOOK);

            // An unknown id returns null rather than an empty entity, and CanRetryProcess reads
            // null as not retryable.
            if (dt != null && dt.Rows.Count > 0)
                return GetEntiyObject(dt.Rows[0]);
            else
                return null;
        }

        /// <summary>
        /// Maps a SATProcess row to the entity. Every column named below must exist in the row's
        /// table, because indexing a missing column throws. DBNull falls back to a default: 0 for
        /// numbers, empty for text, false for flags and DateTime.Today for the four dates.
        /// </summary>
        public static eEntity.CLS_SATProcess_Info GetEntiyObject(DataRow rw)
        {
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_SATProcess_Info SATProcess = 
                new eEntity.CLS_SATProcess_Info();

            // Numbers are read through ToString and Convert.ToInt32, so a stored value whose text
            // is not an integer, such as 2.5, throws FormatException.
            SATProcess.Id = rw["ProcessId"] != DBNull.Value ? Convert.ToInt32(rw["ProcessId"].ToString()) : 0;
            SATProcess.ProcessUser = rw["ProcessUser"] != DBNull.Value ? rw["ProcessUser"].ToString() : string.Empty;

            // A null date becomes today at midnight, so a missing FinalDate or EndOn looks the
            // same as one stored as today. The round trip through text parses with the current
            // culture.
            SATProcess.InitialDate = rw["InitialDate"] != DBNull.Value ? Convert.ToDateTime(rw["InitialDate"].ToString()) : DateTime.Today;
            SATProcess.FinalDate = rw["FinalDate"] != DBNull.Value ? Convert.ToDateTime(rw["FinalDate"].ToString()) : DateTime.Today;

            SATProcess.StartOn = rw["StartOn"] != DBNull.Value ? Convert.ToDateTime(rw["StartOn"].ToString()) : DateTime.Today;
            SATProcess.EndOn = rw["EndOn"] != DBNull.Value ? Convert.ToDateTime(rw["EndOn"].ToString()) : DateTime.Today;

            // Flags are converted from the raw value. Convert.ToBoolean accepts a bit column's
            // bool, and for a number it treats any nonzero value as true.
            SATProcess.SaveInvoice = rw["SaveInvoice"] != DBNull.Value ? Convert.ToBoolean(rw["SaveInvoice"]) : false;
            SATProcess.SaveReceived = rw["SaveReceived"] != DBNull.Value ? Convert.ToBoolean(rw["SaveReceived"]) : false;
            SATProcess.Complement = rw["Complement"] != DBNull.Value ? rw["Complement"].ToString() : string.Empty;

            SATProcess.SearchFinished = rw["SearchFinished"] != DBNull.Value ? Convert.ToBoolean(rw["SearchFinished"]) : false;
            SATProcess.DownloadFinished = rw["DownloadFinished"] != DBNull.Value ? Convert.ToBoolean(rw["DownloadFinished"]) : false;
            SATProcess.ImportFinished = rw["ImportFinished"] != DBNull.Value ? Convert.ToBoolean(rw["ImportFinished"]) : false;
            // ImportFinished2 is the second import flag, which SetStatusImport sets for every CFDI
            // type other than 0.
            SATProcess.ImportFinished2 = rw["ImportFinished2"] != DBNull.Value ? Convert.ToBoolean(rw["ImportFinished2"]) : false;

            SATProcess.AmountFind = rw["AmountFind"] != DBNull.Value ? Convert.ToInt32(rw["AmountFind"].ToString()) : 0;
            SATProcess.AmountDownload = rw["AmountDownload"] != DBNull.Value ? Convert.ToInt32(rw["AmountDownload"].ToString()) : 0;
            SATProcess.AmountImport = rw["AmountImport"] != DBNull.Value ? Convert.ToInt32(rw["AmountImport"].ToString()) : 0;

            SATProcess.Overwrite = rw["Overwrite"] != DBNull.Value ? Convert.ToBoolean(rw["Overwrite"]) : false;

            SATProcess.ImportClients = rw["ImportClients"] != DBNull.Value ? Convert.ToBoolean(rw["ImportClients"]) : false;
            SATProcess.ImportSuppliers = rw["ImportSuppliers"] != DBNull.Value ? Convert.ToBoolean(rw["ImportSuppliers"]) : false;
            SATProcess.ImportEmployes = rw["ImportEmployes"] != DBNull.Value ? Convert.ToBoolean(rw["ImportEmployes"]) : false;
            SATProcess.ImportProducts = rw["ImportProducts"] != DBNull.Value ? Convert.ToBoolean(rw["ImportProducts"]) : false;

            SATProcess.ImportSuplierProduct = rw["ImportSuplierProduct"] != DBNull.Value ? Convert.ToBoolean(rw["ImportSuplierProduct"]) : false;
            SATProcess.ImportEmployesProduct = rw["ImportEmployesProduct"] != DBNull.Value ? Convert.ToBoolean(rw["ImportEmployesProduct"]) : false;

            // Cookie holds the text last stored by SetCookieToProcces.
            SATProcess.Cookie = rw["Cookie"] != DBNull.Value ? rw["Cookie"].ToString(): string.Empty;

            SATProcess.KeepFiles = rw["KeepFiles"] != DBNull.Value ? Convert.ToBoolean(rw["KeepFiles"]) : false;

            // These two retry counters are what CanRetryProcess tests.
            SATProcess.RetryImport = rw["RetryImport"] != DBNull.Value ? Convert.ToInt32(rw["RetryImport"].ToString()) : 0;
            SATProcess.RetryImportReceived = rw["RetryImportReceived"] != DBNull.Value ? Convert.ToInt32(rw["RetryImportReceived"].ToString()) : 0;
            
            return SATProcess;
        }

        /// <summary>
        /// A process can be retried when a requested side still has retries left: SaveInvoice with
        /// RetryImport above 0, or SaveReceived with RetryImportReceived above 0. Example:
        /// SaveInvoice=false, SaveReceived=true and RetryImportReceived=2 give true, while both
        /// counters at 0 give false whatever the flags are.
        /// </summary>
        public static bool CanRetryProcess(int id)
        {
            // An exception from the lookup is not caught here and reaches the caller.
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_SATProcess_Info prc = GetEntiyObject(id);

            if (prc == null)
                return false;

            if (prc.SaveInvoice && prc.RetryImport > 0)
                return true;
            else if (prc.SaveReceived && prc.RetryImportReceived > 0)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Duplica las comillas simples de un texto que se inserta en una instrucción SQL.
        /// </summary>
        private static string EscapeSqlText(string value)
        {
            // Doubles every single quote so the value stays one literal inside '...' in the built
            // SQL; for example it's becomes it''s. Null stays null, and string.Format then writes
            // nothing for it, so the SQL ends up with ''.
            return value == null ? null : value.Replace("'", "''");
        }

        #region - Funciones relacionadas con el proceso SATProcessCFDI -

        //atrapar el error si lo hay, 1. error de constrata violata
        //2. error de campo requerido
        public static void InsertCFDI(DataTable dt)
        {
            // Opens its own connection from the connection string and writes all rows of dt to
            // SATProcessCFDI in one call. No column mappings are set, so SqlBulkCopy matches
            // columns by position and dt's column order must follow the table's.
            using (SqlBulkCopy s = new SqlBulkCopy(GLOBAL.CONFIG.CONN_STRING_BOOK))
            {
                // The catch only rethrows, so a constraint or required-field error reaches the
                // caller unchanged. The using block disposes the bulk copy on both paths.
                try
                {
                    s.DestinationTableName = CLS_SATProcess_DAL.CFDITableName;
                    s.WriteToServer(dt);
                    s.Close();
                }
                catch (Exception) { throw; }
            }
            
        }

        //atrapar el error si lo hay, 1. error de constrata violata
        //2. error de campo requerido
        public static void InsertCANC(DataTable dt)
        {
            // Works like InsertCFDI, but into SATProcessCANC. Only SqlException is named in the
            // catch and it is rethrown, so every exception ends up with the caller.
            using (SqlBulkCopy s = new SqlBulkCopy(GLOBAL.CONFIG.CONN_STRING_BOOK))
            {
                try
                {
                    s.DestinationTableName = CLS_SATProcess_DAL.CANCTableName;
                    s.WriteToServer(dt);
                    s.Close();
                }
                catch (SqlException) { throw; }
            }

        }

        /// <summary>
        /// Función que inserta el proceso de Satelites Importación BOOK en la base de datos.
        /// </summary>
        /// <param name="SATProcess">Satelites Importación BOOK DataRow</param>
        /// <returns></returns>
        public static int InsertProcess(eEntity.CLS_SATProcess_Info SATProcess)
        {
            // Builds a single INSERT from the entity's public properties and returns the new
            // identity. The bare catch turns any failure into a return value of 0.
            try
            {
                // Reflection does not guarantee property order, but names and values are appended
                // in the same loop pass, so the two lists stay aligned.
                PropertyInfo[] propInfo = GetProperties(SATProcess);

                if (propInfo == null) return 0;
                
                string fields = string.Empty;
                string values = string.Empty;

                foreach (PropertyInfo prop in propInfo)
                {
                    // Id is left out so the database assigns the key, which is then read back by
                    // select @@identity and returned.
                    if (prop.Name == "Id")
                        continue;

                    // A column name is appended for every property except Id, but a value is
                    // appended only for DateTime, string, bool and int. The entity's properties
                    // must therefore all be of those types for the two lists to have the same
                    // count.
                    fields += string.Format("{0},", prop.Name);

                    // The H pattern prints hours 0 to 23 without padding, for example 7:05:00 or
                    // 19:05:00, and the whole date is quoted.
                    if (prop.PropertyType == typeof(DateTime))
                        values += string.Format("'{0}',", ((DateTime)prop.GetValue(SATProcess, null)).ToString("yyyy-MM-dd H:mm:ss"));

                    // Text goes through EscapeSqlText and single quotes. A null property becomes
                    // ''.
                    if (prop.PropertyType == typeof(string))
                        values += string.Format("'{0}',", EscapeSqlText(Convert.ToString(prop.GetValue(SATProcess, null))));

                    // bool.ToString() gives True or False. After ToUpper it is compared with TRUE,
                    // so true writes 1 and false writes 0.
                    if (prop.PropertyType == typeof(bool))
                        values += string.Format("{0},", prop.GetValue(SATProcess, null).ToString().ToUpper() == "TRUE" ? "1" : "0");
                    
                    // Ints are written unquoted in their default text form, for example 42 or -3.
                    if (prop.PropertyType == typeof(int))
                        values += string.Format("{0},", prop.GetValue(SATProcess, null));
                }

                // Drops the trailing comma from each list. For example, ProcessUser,SaveInvoice,
                // becomes ProcessUser,SaveInvoice, and 'abc',1, becomes 'abc',1. If there are no
                // usable properties the lists are empty, Substring throws, and the method returns
                // 0.
                fields = fields.Substring(0, fields.Length - 1);
                values = values.Substring(0, values.Length - 1);

                string insert = string.Format("insert into {0} ({1}) values ({2});", CLS_SATProcess_DAL.ProcessTableName, fields, values);
                // The select runs in the same batch as the insert, so @@identity returns the last
                // identity value created in this session, which is the one the insert produced.
                insert += string.Format("select @@identity;", CLS_SATProcess_DAL.ProcessTableName, fields, values);

                DataTable dt = SqlHelper.ExecuteDatatable(insert, GLOBAL.CONFIG.CONN_STRING_BOOK);

                // The first cell of the result is the new ProcessId. An empty or null result
                // throws here and is turned into 0.
                return Convert.ToInt32(dt.Rows[0][0].ToString());
            }
            catch  { return 0; }
        }

        #endregion - Funciones relacionadas con el proceso SATProcessCFDI -

        #region - Funciones relacionadas con el proceso SATProcessDownload -

        /// <summary>
        /// Bulk-copies dt into the named table over the caller's connection and reports failure as
        /// a message instead of an exception. An empty return means either success or that nothing
        /// was tried, because dt was null or the table name was blank. The connection is passed by
        /// ref but never reassigned, and it must already be open; any error comes back as
        /// ex.Message.
        /// </summary>
        public static string InsertTable(DataTable dt, string DestinationTable, ref SqlConnection connection)
        {
            if (dt == null) return string.Empty;
            if (string.IsNullOrEmpty(DestinationTable)) return string.Empty;            

            // A SqlBulkCopy built on an existing connection does not own it, so disposing the bulk
            // copy leaves the caller's connection open for more work.
            using (SqlBulkCopy s = new SqlBulkCopy(connection))
            {
                try
                {
                    s.DestinationTableName = DestinationTable;
                    s.WriteToServer(dt);
                    s.Close();
                }
                catch (Exception ex) { return ex.Message; }
            }

            return string.Empty;
        }

        /// <summary>
        /// Stores the cookie on the process row and returns that row's Comments in the same round
        /// trip. This lets the caller pick up messages written by AddMssgToProcess or
        /// SetFinishSearchToProcces while it refreshes the cookie.
        /// </summary>
        public static string SetCookieToProcces(int ProccesId, string cookie)
        {
            try
            {
                string update = string.Empty;

                // The batch wraps the statements in TRY and a transaction, so a failing statement
                // is rolled back and the CATCH branch returns a row instead of raising an error.
                update += string.Format("BEGIN TRY {0}", "\n");
                update += string.Format("  BEGIN TRANSACTION {0}", "\n");
                // The cookie is escaped before it goes inside quotes. The update and the select
                // share one transaction, so the Comments value is read from the same row state.
                update += string.Format("    update {1} set Cookie = '{3}' where ProcessId = {2}; {0}", 
                    "\n", CLS_SATProcess_DAL.ProcessTableName, ProccesId, EscapeSqlText(cookie));
                update += string.Format("    select Comments from {0} where ProcessId = {1};", CLS_SATProcess_DAL.ProcessTableName, ProccesId);
                update += string.Format("  COMMIT TRANSACTION {0}", "\n");
                update += string.Format("END TRY {0}", "\n");
                update += string.Format("BEGIN CATCH {0}", "\n");
                update += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                update += string.Format("  select 0 as Value {0}", "\n");
                update += string.Format("END CATCH {0}", "\n");
                
                DataTable dt = SqlHelper.ExecuteDatatable(update, GLOBAL.CONFIG.CONN_STRING_BOOK);
                
                // If the CATCH branch ran, its only column is Value and not Comments, so the
                // column lookup throws and the outer catch returns an empty string. An unknown
                // ProcessId updates nothing, selects no rows, and also returns an empty string.
                if(dt != null && dt.Rows.Count > 0)
                    return dt.Rows[0]["Comments"] == DBNull.Value ? string.Empty : dt.Rows[0]["Comments"].ToString();
                
                return string.Empty;
            }
            catch (Exception ex) 
            {
                // Failures are only written to the console, so a caller cannot tell an error from
                // an empty comment.
                string Error = string.Format("SetCookieToProcces: {0}", ex.Message);
                System.Console.WriteLine(Error);

                return string.Empty;
            }
        }

        /// <summary>
        /// Sets SearchFinished and replaces Comments. It returns true only when the batch reaches
        /// select 1 inside the TRY block, and false when the CATCH branch answers 0 or the call
        /// throws. An unknown ProcessId still returns true, because an update that matches no rows
        /// does not fail.
        /// </summary>
        public static bool SetFinishSearchToProcces(int ProccesId, string comments)
        {
            try
            {
                string update = string.Empty;

                update += string.Format("BEGIN TRY {0}", "\n");
                update += string.Format("  BEGIN TRANSACTION {0}", "\n");
                // The comment is cut by Funciones.StringLimit to 100 characters with the suffix
                // before its quotes are doubled. Once SQL undoes the doubling, the stored text has
                // the cut length.
                update += string.Format("    update {1} set SearchFinished = 1, Comments='{3}' where ProcessId = {2} {0}", 
                    "\n", CLS_SATProcess_DAL.ProcessTableName, ProccesId, EscapeSqlText(Funciones.StringLimit(comments, 100, "...")));
                update += string.Format("    select 1 as Value {0}", "\n");
                update += string.Format("  COMMIT TRANSACTION {0}", "\n");
                update += string.Format("END TRY {0}", "\n");
                update += string.Format("BEGIN CATCH {0}", "\n");
                update += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                update += string.Format("  select 0 as Value {0}", "\n");
                update += string.Format("END CATCH {0}", "\n");

                // Convert.ToBoolean maps the scalar 1 from the TRY branch to true and the 0 from
                // the CATCH branch to false.
                return Convert.ToBoolean(SqlHelper.ExecuteScalar(update, GLOBAL.CONFIG.CONN_STRING_BOOK));
            }
            catch (Exception ex)
            {
                string Error = string.Format("SetProccesAsDownloadFinished: {0}", ex.Message);
                System.Console.WriteLine(Error);

                return false;
            }
        }

        /// <summary>
        /// Records EndOn and refreshes the three counters in one UPDATE by counting rows of
        /// SATProcessCFDI whose SessionId equals the ProcessId. Example: 10 found rows, 7 with
        /// Downloaded=1 and 5 with Imported=1 store AmountFind=10, AmountDownload=7 and
        /// AmountImport=5. It returns true when the TRY branch committed.
        /// </summary>
        public static bool SetEndTimeToProcces(int ProccesId, DateTime EndTime)
        {
            try
            {
                string update = string.Empty;

                update += string.Format("BEGIN TRY {0}", "\n");
                update += string.Format("  BEGIN TRANSACTION {0}", "\n");
                // The table name also serves as the qualifier of every SET target. HH pads the
                // hour to two digits, unlike the H pattern used elsewhere in this class.
                update += string.Format("    update {0} set {0}.EndOn = '{2}', {1}", 
                    CLS_SATProcess_DAL.ProcessTableName, 
                    "\n",
                    EndTime.ToString("yyyy-MM-dd HH:mm:ss"));
                // Each counter is a subquery evaluated when the update runs, so it reflects the
                // download and import marks present at that moment. Calling the method again
                // recomputes all three counters.
                update += string.Format("    {0}.AmountFind=(select count(p.SessionId) from {3} p where p.SessionId={1}),{2}", 
                    CLS_SATProcess_DAL.ProcessTableName, 
                    ProccesId,
                    "\n",
                    CLS_SATProcess_DAL.CFDITableName);
                update += string.Format("    {0}.AmountDownload=(select count(p.SessionId) from {3} p where p.SessionId={1} and p.Downloaded=1),{2}",
                    CLS_SATProcess_DAL.ProcessTableName,
                    ProccesId,
                    "\n",
                    CLS_SATProcess_DAL.CFDITableName);
                // This last SET item has no trailing comma, which closes the list before the WHERE
                // line.
                update += string.Format("    {0}.AmountImport=(select count(p.SessionId) from {3} p where p.SessionId={1} and p.Imported=1){2}",
                    CLS_SATProcess_DAL.ProcessTableName,
                    ProccesId,
                    "\n",
                    CLS_SATProcess_DAL.CFDITableName);
                update += string.Format("    where {0}.ProcessId = {1}; {2}", CLS_SATProcess_DAL.ProcessTableName, ProccesId, "\n");
                update += string.Format("    select 1 as Value {0}", "\n");
                update += string.Format("  COMMIT TRANSACTION {0}", "\n");
                update += string.Format("END TRY {0}", "\n");
                update += string.Format("BEGIN CATCH {0}", "\n");
                update += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                update += string.Format("  select 0 as Value {0}", "\n");
                update += string.Format("END CATCH {0}", "\n");

                return Convert.ToBoolean(SqlHelper.ExecuteScalar(update, GLOBAL.CONFIG.CONN_STRING_BOOK));
            }
            catch (Exception ex)
            {
                string Error = string.Format("SetProccesAsDownloadFinished: {0}", ex.Message);
                System.Console.WriteLine(Error);

                return false;
            }
        }

        /// <summary>
        /// Replaces Comments with the message cut to 400 characters plus the suffix; it does not
        /// append to the old text. It returns true when the TRY branch committed, and the next
        /// SetCookieToProcces or GetCommentsProcess call returns this text.
        /// </summary>
        public static bool AddMssgToProcess(int ProccesId, string Mssg)
        {
            try
            {
                string update = string.Empty;

                update += string.Format("BEGIN TRY {0}", "\n");
                update += string.Format("  BEGIN TRANSACTION {0}", "\n");
                update += string.Format("    update {1} set Comments='{3}' where ProcessId = {2} {0}", 
                    "\n", CLS_SATProcess_DAL.ProcessTableName, ProccesId, EscapeSqlText(Funciones.StringLimit(Mssg, 400, "...")));
                update += string.Format("    select 1 as Value {0}", "\n");
                update += string.Format("  COMMIT TRANSACTION {0}", "\n");
                update += string.Format("END TRY {0}", "\n");
                update += string.Format("BEGIN CATCH {0}", "\n");
                update += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                update += string.Format("  select 0 as Value {0}", "\n");
                update += string.Format("END CATCH {0}", "\n");

                return Convert.ToBoolean(SqlHelper.ExecuteScalar(update, GLOBAL.CONFIG.CONN_STRING_BOOK));
            }
            catch (Exception ex)
            {
                string Error = string.Format("AddMssgToProcess: {0}", ex.Message);
                System.Console.WriteLine(Error);

                return false;
            }
        }

        #endregion - Funciones relacionadas con el proceso SATProcessDownload -

        #region - Funciones Relacionadas con el Proceso de SATProcessLogic -

        /// <summary>
        /// True when the process row has SearchFinished, DownloadFinished and ImportFinished all
        /// set; ImportFinished2 is not tested. A failed query also returns false, so false does not
        /// prove the flags are clear.
        /// </summary>
        public static bool CanLaunchResult(int ProccesId)
        {
            try
            {
                string query = string.Format("select count(ProcessId) AS [id] from {0} where ProcessId={1} AND SearchFinished=1 AND DownloadFinished=1 AND ImportFinished=1", 
                    CLS_SATProcess_DAL.ProcessTableName, ProccesId);
                // COUNT yields an int, so the unboxing cast matches the scalar. With no matching
                // row the count is 0 and the method returns false.
                int count = (int)SqlHelper.ExecuteScalar(query, GLOBAL.CONFIG.CONN_STRING_BOOK) ;

                return count > 0;
            }
            catch(Exception) { return false; }
        }

        /// <summary>
        /// Tests only DownloadFinished. An unknown process and a query failure both read as not
        /// finished.
        /// </summary>
        public static bool IsDownloadFinished(int ProccesId)
        {
            try
            {
                string query = string.Format("select count(ProcessId) AS [id] from {0} where ProcessId={1} AND DownloadFinished=1;",
                    CLS_SATProcess_DAL.ProcessTableName, ProccesId);
                int count = (int)SqlHelper.ExecuteScalar(query, GLOBAL.CONFIG.CONN_STRING_BOOK);

                return count>0;
            }
            catch (Exception) { return false; }
        }

        /// <summary>
        /// Same test for ImportFinished, the flag SetStatusImport sets for CFDI type 0.
        /// </summary>
        public static bool IsImportFinished(int ProccesId)
        {
                try
                {
                    string query = string.Format("select count(ProcessId) AS [id] from {0} where ProcessId={1} AND ImportFinished=1;",
                        CLS_SATProcess_DAL.ProcessTableName, ProccesId);
                    int count = (int)SqlHelper.ExecuteScalar(query, GLOBAL.CONFIG.CONN_STRING_BOOK);

                    return count > 0;
                }
                catch (Exception) { return false; }
        }

        /// <summary>
        /// Same test for ImportFinished2, which SetStatusImport sets for every CFDI type other than
        /// 0.
        /// </summary>
        public static bool IsImportReceivedFinished(int ProccesId)
        {
            try
            {
                string query = string.Format("select count(ProcessId) AS [id] from {0} where ProcessId={1} AND ImportFinished2=1;",
                    CLS_SATProcess_DAL.ProcessTableName, ProccesId);
                int count = (int)SqlHelper.ExecuteScalar(query, GLOBAL.CONFIG.CONN_STRING_BOOK);

                return count > 0;
            }
            catch (Exception) { return false; }
        }

        /// <summary>
        /// Returns the first row's Comments. A missing row, a null value and any exception all give
        /// an empty string.
        /// </summary>
        public static string GetCommentsProcess(int ProcessId)
        {
            string Response = string.Empty;

            try
            {
                string query = string.Format("select comments from {0} where ProcessId={1};",
                    CLS_SATProcess_DAL.ProcessTableName, ProcessId);
                DataTable pl = SqlHelper.ExecuteDatatable(query, GLOBAL.CONFIG.CONN_STRING_BOOK);

                if (pl!=null && pl.Rows.Count>0)
                    Response = pl.Rows[0]["comments"] != DBNull.Value ? pl.Rows[0]["comments"].ToString() : string.Empty;

                return Response;
            }
            catch (Exception) { return string.Empty; }
        }

        /// <summary>
        /// Returns the three completion flags in one query: one row for a known process and none
        /// for an unknown id. Null means the query failed.
        /// </summary>
        public static DataTable GetFinishStatus(int ProccesId)
        {
            try
            {
                string query = string.Format("select DownloadFinished, ImportFinished, ImportFinished2 from {0} where ProcessId={1};",
                    CLS_SATProcess_DAL.ProcessTableName,ProccesId);

                return SqlHelper.ExecuteDatatable(query, GLOBAL.CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception) { return null; }
        }

        /// <summary>
        /// Writes Descargado: plus the status into URL for the session's rows not yet marked
        /// Downloaded=1. A blank UUID widens the update to every such row in the session.
        /// </summary>
        public static bool SetCFDIStatus(int SessionId, string UUID, string Status)
        {
            try
            {
                string filter = string.Empty;
                // Without a UUID the filter stays empty. Rows whose Downloaded is NULL are still
                // skipped, because NULL <> 1 is not true in SQL.
                if (!string.IsNullOrEmpty(UUID))
                    filter = string.Format("and UUID = '{0}'", EscapeSqlText(UUID));

                string update = string.Empty;

                update += string.Format("BEGIN TRY {0}", "\n");
                update += string.Format("  BEGIN TRANSACTION {0}", "\n");
                // URL is overwritten here, while SetCFDIStatusByUUIDs later appends |Importado:...
                // to it. GetDownloadedCFDIs depends on that second note being absent.
                update += string.Format("    update {1} set URL = 'Descargado:{4}' where SessionId = {2} and Downloaded <> 1 {3} {0}",
                    "\n", 
                    CLS_SATProcess_DAL.CFDITableName, 
                    SessionId, 
                    filter, 
                    EscapeSqlText(Status));
                update += string.Format("  COMMIT TRANSACTION {0}", "\n");
                update += string.Format("END TRY {0}", "\n");
                update += string.Format("BEGIN CATCH {0}", "\n");
                update += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                update += string.Format("END CATCH {0}", "\n");

                // The CATCH branch returns nothing. The bool comes from Convert.ToBoolean on
                // ExecuteNonQuery's result, so a nonzero affected count reads as true and no
                // matching rows reads as false.
                return Convert.ToBoolean(SqlHelper.ExecuteNonQuery(update, GLOBAL.CONFIG.CONN_STRING_BOOK));
            }
            catch (Exception ex)
            {
                string Error = string.Format("SetCFDIAsDownloaded: {0}", ex.Message);
                System.Console.WriteLine(Error);

                return false;
            }
        }

        /// <summary>
        /// Obtiene los nombres de las propiedades de un objeto
        /// </summary>
        /// <param name="SATProcess"></param>
        /// <returns></returns>
        private static PropertyInfo[] GetProperties(eEntity.CLS_SATProcess_Info SATProcess)
        {
            // Returns the public properties of the object's runtime type, including inherited
            // ones. A null argument throws inside the try and yields null, which makes
            // InsertProcess return 0.
            try
            {
                Type systemType = null;
                PropertyInfo[] propInfo = null;

                systemType = SATProcess.GetType();
                propInfo = systemType.GetProperties();

                return propInfo;
            }
            catch { return null; }
        }

        #endregion - Funciones Relacionadas con el Proceso de SATProcessLogic -

        #endregion - General Methods -

        #region - Funciones Propias de Importación Books del SAT -

        #region - Variables y Propiedades -

        /// <summary>
        /// Pairs a book name, which is the lookup key in BooksList, with the DataTable that
        /// collects that book's rows. Because this is a struct, List.Find returns a copy, but
        /// DataContent is a reference, so NewRow and Rows.Add on the copy reach the shared table;
        /// assigning a field on the copy would not change the list. If no entry has the name, Find
        /// returns a default value whose DataContent is null.
        /// </summary>
        public struct SATBooks
        {
            public string BookName;
            public DataTable DataContent;
            public int GenericNumDoc;
            public int CurrentNumDoc;
            public int NextNumDoc;
        }
        
        /// <summary>
        /// Must hold an entry for every name looked up: gMaestraSat, gComprobanteSATENC,
        /// gComprobanteSATDET, Aud_ImpuestosTraslados, Aud_ImpuestosRetenciones, the five
        /// ComplementosPagos books, gRecibosSAT, gBitacoraSAT, ComercioExteriorSAT,
        /// ComercioExteriorMercanciaSAT and MercanciaDescripcionEspecificaSAT. Each table needs the
        /// columns written below, in the destination's order. A missing entry throws
        /// NullReferenceException on first use.
        /// </summary>
        public List<SATBooks> BooksList { get; set; }

        //envia el numero de maestra desde donde debe empezar
        public int IdMaestra { get; set; }
        //envia el numero de comprobante desde donde debe empezar
        public int IdComprobante { get; set; }
        //envia el numero de impuestos traslado desde donde debe empezar
        public int IdImpuestoTras { get; set; }
        //envia el numero de impuestos retencion desde donde debe empezar
        public int IdImpuestoRet { get; set; }
        //envia el numero de pago desde donde debe empezar
        public int IdPago { get; set; }
        //envia el numero de pago docto relacionado desde donde debe empezar
        public int IdPagoDocto { get; set; }
        //envia el numero de pago impuesto desde donde debe empezar
        public int IdPagoImpuesto { get; set; }
        //envia el numero de pago traslado desde donde debe empezar
        public int IdPagoTras { get; set; }
        //envia el numero de pago retencion desde donde debe empezar
        public int IdPagoRet { get; set; }
        //envia el numero de recibo desde donde debe empezar
        public int IdRecibo { get; set; }
        //envia el numero de bitacora desde donde debe empezar
        public int IdBitacora { get; set; }
        //envia el número de comercio exterior
        public int IdComercioExteriorSAT { get; set; }
        //envía el número de comercio exterior de la mercancía
        public int IdComercioExteriorMercanciaSAT { get; set; }
        //envia el número de mercancía descripciones especificas
        public int IdMercanciaDescripcionEspecificaSAT { get; set; }


        //Cve de Bloqueo para la tabla Maestra
        public int Cve_Maestra { get; set; }
        //Cve de Bloqueo para la tabla Comprobante
        public int Cve_Comprobante { get; set; }
        //Cve de Bloqueo para la tabla ImpuestoTras
        public int Cve_ImpuestoTras { get; set; }
        //Cve de Bloqueo para la tabla ImpuestoRet
        public int Cve_ImpuestoRet { get; set; }
        //Cve de Bloqueo para la tabla Pago
        public int Cve_Pago { get; set; }
        //Cve de Bloqueo para la tabla PagoDocto
        public int Cve_PagoDocto { get; set; }
        //Cve de Bloqueo para la tabla PagoImpuesto
        public int Cve_PagoImpuesto { get; set; }
        //Cve de Bloqueo para la tabla PagoTras
        public int Cve_PagoTras { get; set; }
        //Cve de Bloqueo para la tabla PagoRet
        public int Cve_PagoRet { get; set; }
        //Cve de Bloqueo para la tabla Recibo
        public int Cve_Recibo { get; set; }
        //Cve de Bloqueo para la tabla Bitacora
        public int Cve_Bitacora { get; set; }
        //Cve de Bloqueo para la tabla ComercioExteriorSAT
        public int Cve_ComercioExteriorSAT { get; set; }
        //Cve de Bloqueo para la tabla ComercioExteriorMercanciaSAT
        public int Cve_ComercioExteriorMercanciaSAT { get; set; }
        //Cve de Bloqueo para la tabla MercanciaDescripcionEspecificaSAT
        public int Cve_MercanciaDescripcionEspecificaSAT { get; set; }

        #region - Nombre de Tablas de la Importación de CFDIS -

        /// <summary>
        /// Destination tables for BulkIns. They are separate from the book names, which are only
        /// keys in BooksList, so a book can be written to any table whose columns match by
        /// position.
        /// </summary>
        public string MaestraTableName { get; set; }
        public string ComprobanteTableName { get; set; }
        /// <summary>
        /// Receives the detail lines from the gComprobanteSATDET book.
        /// </summary>
        public string ComprobanteDETTableName { get; set; }
        public string ImpuestoTrasTableName { get; set; }
        public string ImpuestoRetTableName { get; set; }
        public string PagoTableName { get; set; }
        public string PagoDoctoTableName { get; set; }
        public string PagoImpuestoTableName { get; set; }
        public string PagoTrasTableName { get; set; }
        public string PagoRetTableName { get; set; }
        /// <summary>
        /// Destination of the gRecibosSAT book. BuildDataSATBooks adds no rows to that book;
        /// InsertBooksSAT only shifts and writes whatever rows the book holds.
        /// </summary>
        public string ReciboTableName { get; set; }
        /// <summary>
        /// Used only by InsertBitacoraSAT; InsertBooksSAT does not write the log table.
        /// </summary>
        public string BitacoraTableName { get; set; }
        public string ComercioExteriorSATTableName { get; set; }
        public string ComercioExteriorMercanciaSATTableName { get; set; }
        public string MercanciaDescripcionEspecificaSATTableName { get; set; }
        #endregion - Nombre de Tablas de la Importación de CFDIS -

        #endregion - Variables y Propiedades -

        #region - Funciones para la importación de Libros -

        #region - Funciones que Cargan la Información en los DataTable -

        /// <summary>
        /// Función que construye la estructura de los Datatable que se utilizarán en la importación de CFDIs del SAT
        /// </summary>
        /// <param name="MaestraInfo"></param>
        /// <param name="ComprobanteInfo"></param>
        /// <param name="ImpuestosTrasladados"></param>
        /// <param name="ImpuestosRetenidos"></param>
        public string BuildDataSATBooks( CLS_gMaestraInfo MaestraInfo, 
                                        CLS_gComprobanteInfo ComprobanteInfo, 
                                        List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados, 
                                        List<CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos, 
                                        List<CLS_PagoSATInfo> Pagos, 
                                        List<CLS_ComercioExteriorSATInfo> ComercioExterior)
        {
            // Adds one CFDI to the books: a gMaestraSat header, a gComprobanteSATENC row, its
            // detail lines, and its tax, payment and foreign-trade rows. At this stage the Id
            // counters are local numbers: each row takes the current counter as NUM_DOC, child
            // rows store their parent's number as a link, and the counters advance. InsertBooksSAT
            // later adds a folio to all of them. The method returns empty on success or the
            // exception message, and rows added before a failure stay in their tables.
            try
            {
                #region - Limpieza de Variables -
                // Null text fields are replaced with empty strings before use. These replacements
                // are made on the caller's MaestraInfo object, so the caller sees them afterwards.
                MaestraInfo.RazonSocialEmisor = MaestraInfo.RazonSocialEmisor != null ? MaestraInfo.RazonSocialEmisor : string.Empty;
                MaestraInfo.RazonSocialReceptor = MaestraInfo.RazonSocialReceptor != null ? MaestraInfo.RazonSocialReceptor : string.Empty;
                MaestraInfo.Serie = MaestraInfo.Serie != null ? MaestraInfo.Serie : string.Empty;
                MaestraInfo.Folio = MaestraInfo.Folio != null ? MaestraInfo.Folio : string.Empty;
                MaestraInfo.Informacion = MaestraInfo.Informacion != null ? MaestraInfo.Informacion : string.Empty;
                // An empty AcuseCancelado is normalized here too, so a null value is never passed
                // below.
                MaestraInfo.AcuseCancelado = (!string.IsNullOrEmpty(MaestraInfo.AcuseCancelado)) ? MaestraInfo.AcuseCancelado : string.Empty;

                MaestraInfo.ClaveNomina = MaestraInfo.ClaveNomina != null ? MaestraInfo.ClaveNomina : string.Empty;
                MaestraInfo.TipoNomina = MaestraInfo.TipoNomina != null ? MaestraInfo.TipoNomina : string.Empty;
                MaestraInfo.PeriodicidadPago = MaestraInfo.PeriodicidadPago != null ? MaestraInfo.PeriodicidadPago : string.Empty;

                // Pagos must not be null, because its Count is read here and again later. When
                // there are payments, the first one supplies the header's payment date and amount:
                // a blank Monto gives 0, and an unparsable FechaPago throws and aborts the whole
                // document.
                if (Pagos.Count > 0)
                {
                    MaestraInfo.FechaPago = Convert.ToDateTime(Pagos[0].FechaPago);
                    MaestraInfo.MontoPago = !string.IsNullOrEmpty(Pagos[0].Monto) ? Convert.ToDecimal(Pagos[0].Monto) : 0;
                }
                #endregion - Limpieza de Variables -

                

                // This local holds the payment date as text and is used only for FechaPagoSAT. The
                // FHA_ALTA column itself takes the current time.
                string FHA_ALTA = MaestraInfo.FechaPago.ToString("yyyy-MM-dd H:mm:ss");

                #region - Diseño de Info para gMaestraSat -

                SATBooks Book = this.BooksList.Find(x => x.BookName == "gMaestraSat");

                // Num_doc is relative at this point. For example, if the counter started at 0 and
                // this is the third document, the header gets 2 and its children link to 2.
                DataRow gMaestra = this.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.NewRow();

                // CVE_BLOQ comes from the block key set on the instance. Every row also gets the
                // creation time, the current user's initials and the fixed header values 0, 0 and
                // 1.
                gMaestra["CVE_BLOQ"]            = this.Cve_Maestra;
                gMaestra["FHA_ALTA"]            = System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                gMaestra["USUARIO"]             = GLOBAL.gUsuario.Iniciales;
                gMaestra["NUMDOCPADRE"]         = 0;
                gMaestra["BLQPADRE"]            = 0;
                gMaestra["CONT_ENC"]            = 1;

                gMaestra["Num_doc"]             = this.IdMaestra;

                // The header's UUID is stored as given, while the comprobante row below escapes
                // its own UUID.
                gMaestra["UUIDSAT"]             = MaestraInfo.uuid;
                gMaestra["FechaTimbradoSAT"]    = MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd H:mm:ss");
                gMaestra["FechaFacturacionSAT"] = MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd H:mm:ss");

                gMaestra["SerieSAT"]            = Funciones.StringLimit(MaestraInfo.Serie, 100, string.Empty);
                gMaestra["FolioSAT"]            = Funciones.StringLimit(MaestraInfo.Folio, 100, string.Empty);
                // Most text goes through Funciones.sqlEscape and then StringLimit. The limits
                // (100, 300, 500) are set per column and differ between this table and
                // gComprobanteSATENC.
                gMaestra["OrigenSAT"]           = Funciones.StringLimit(Funciones.sqlEscape(MaestraInfo.Origen), 100, string.Empty);
                gMaestra["TipoComprobanteSAT"]  = Funciones.sqlEscape(MaestraInfo.TipoComprobante);
                gMaestra["AgrupacionIdSAT"]     = MaestraInfo.AgrupacionId;

                gMaestra["RFCEmisorSAT"]            = Funciones.StringLimit(Funciones.sqlEscape(MaestraInfo.RFCEmisor), 300, string.Empty);
                // The names, XmlSAT and AcuseCanceladoSAT are stored as given, because bulk copy
                // writes values as they are and does not undo doubled quotes.
                gMaestra["RazonSocialEmisorSAT"]    = Funciones.StringLimit(
                        MaestraInfo.RazonSocialEmisor
                        , 500, 
                    string.Empty);
                gMaestra["RFCReceptorSAT"]          = Funciones.StringLimit(Funciones.sqlEscape(MaestraInfo.RFCReceptor), 300, string.Empty);
                gMaestra["RazonSocialReceptorSAT"]  = Funciones.StringLimit(
                        MaestraInfo.RazonSocialReceptor
                        , 500, 
                    string.Empty);

                gMaestra["SubtotalSAT"]         = MaestraInfo.Subtotal;
                gMaestra["DescuentoSAT"]        = MaestraInfo.Descuento;
                gMaestra["IvaSAT"]              = MaestraInfo.Iva;
                gMaestra["ISHPorcentajeSAT"]    = MaestraInfo.ISHPorcentaje;
                gMaestra["ISHImporteSAT"]       = MaestraInfo.ISHImporte;
                gMaestra["TotalSAT"]            = MaestraInfo.Total;

                gMaestra["MonedaSAT"]           = Funciones.StringLimit(Funciones.sqlEscape(MaestraInfo.Moneda), 500, string.Empty);
                gMaestra["TipoCambioSAT"]       = MaestraInfo.TipoDeCambio;

                gMaestra["AnioSAT"]             = MaestraInfo.Año;
                gMaestra["MesSAT"]              = MaestraInfo.Mes;

                gMaestra["ClaveNominaSAT"]      = Funciones.StringLimit(Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)), 300, string.Empty);
                gMaestra["TipoNominaSAT"]       = Funciones.StringLimit(Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)), 300, string.Empty);
                gMaestra["PeriodicidadPagoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)), 300, string.Empty);

                // Year 1 means FechaPago is still DateTime.MinValue, that is, there is no payment
                // date. In that case FechaPagoSAT is left at the column's default in the
                // DataTable.
                if(MaestraInfo.FechaPago.Year>1)
                    gMaestra["FechaPagoSAT"] = FHA_ALTA;
                
                // Flags are written as the strings 1 and 0; the DataTable column's type decides
                // how they are held.
                gMaestra["CanceladoSAT"]                = MaestraInfo.Cancelado   == true ? "1" : "0";

                gMaestra["InformacionSAT"]              = Funciones.sqlEscape(MaestraInfo.Informacion);
                gMaestra["IsValidSAT"]                  = MaestraInfo.IsValid               == true ? "1" : "0";

                gMaestra["XmlSAT"]                      = MaestraInfo.XML;

                gMaestra["IdPDFSAT"]                    = MaestraInfo.IdPDF;

                gMaestra["CanceladoContabilizadoSAT"]   = MaestraInfo.CanceladoContabilizado  == true ? "1" : "0";
                gMaestra["AcuseCanceladoSAT"]           = MaestraInfo.AcuseCancelado;

                gMaestra["VersionSAT"]                  = MaestraInfo.VersionCFDI;
                gMaestra["FormaDePagoSAT"]              = MaestraInfo.FormaDePago;
                gMaestra["MetodoDePagoSAT"]             = MaestraInfo.MetodoDePago;
                gMaestra["MontoPagoSAT"]                = MaestraInfo.MontoPago;
                gMaestra["LugarExpedicionSAT"]          = MaestraInfo.LugarExpedicion;

                // Adding the row puts it in the shared table behind the list entry, so it is
                // included when InsertBooksSAT writes that book.
                this.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows.Add(gMaestra);

                Book = this.BooksList.Find(x => x.BookName == "gMaestraSat");

                #endregion - Diseño de Info para gMaestraSat -

                #region - Diseño de Info para Comprobantes -

                // The ENC row links to its header through IdgMaestraSAT = IdMaestra, and that link
                // is later shifted by the same folio as gMaestraSat's Num_doc.
                DataRow gComprobanteSATENC = this.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.NewRow();

                gComprobanteSATENC["CVE_BLOQ"] = this.Cve_Comprobante;
                gComprobanteSATENC["FHA_ALTA"] = System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                gComprobanteSATENC["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                gComprobanteSATENC["NUMDOCPADRE"] = 0;
                gComprobanteSATENC["BLQPADRE"] = 0;
                gComprobanteSATENC["CONT_ENC"] = 1;

                gComprobanteSATENC["Num_Doc"] = this.IdComprobante;
                gComprobanteSATENC["IdgMaestraSAT"] = this.IdMaestra;
                gComprobanteSATENC["UUIDSAT"] = Funciones.sqlEscape(ComprobanteInfo.UUID);
                gComprobanteSATENC["SerieSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.Serie), 255, string.Empty);
                gComprobanteSATENC["FolioSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.Folio), 255, string.Empty);
                // FechaTimbrado is assigned as its own value rather than formatted to text like
                // the header's dates.
                gComprobanteSATENC["FechaTimbradoSAT"] = ComprobanteInfo.FechaTimbrado;

                gComprobanteSATENC["EmisorRFCSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorRFC), 500, string.Empty);
                gComprobanteSATENC["EmisorRazonSocialSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial), 500, string.Empty);
                gComprobanteSATENC["EmisorCalleSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorCalle), 500, string.Empty);
                gComprobanteSATENC["EmisorCodigoPostalSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorCodigoPostal), 300, string.Empty);
                gComprobanteSATENC["EmisorColoniaSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorColonia), 500, string.Empty);
                gComprobanteSATENC["EmisorEstadoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorEstado), 500, string.Empty);
                gComprobanteSATENC["EmisorMunicipioSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio), 500, string.Empty);
                gComprobanteSATENC["EmisorNoExteriorSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior), 500, string.Empty);
                gComprobanteSATENC["EmisorPaisSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorPais), 500, string.Empty);

                gComprobanteSATENC["ReceptorRFCSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC), 500, string.Empty);
                gComprobanteSATENC["ReceptorRazonSocialSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial), 500, string.Empty);
                gComprobanteSATENC["ReceptorCalleSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle), 500, string.Empty);
                gComprobanteSATENC["ReceptorCodigoPostalSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorCodigoPostal), 500, string.Empty);
                gComprobanteSATENC["ReceptorColoniaSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia), 500, string.Empty);
                gComprobanteSATENC["ReceptorEstadoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado), 500, string.Empty);
                gComprobanteSATENC["ReceptorMunicipioSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio), 500, string.Empty);
                gComprobanteSATENC["ReceptorNoExteriorSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior), 500, string.Empty);
                gComprobanteSATENC["ReceptorPaisSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorPais), 500, string.Empty);

                gComprobanteSATENC["SubtotalSAT"] = ComprobanteInfo.Subtotal;
                gComprobanteSATENC["DescuentoSAT"] = ComprobanteInfo.Descuento;
                gComprobanteSATENC["IvaSAT"] = ComprobanteInfo.Iva;
                gComprobanteSATENC["TotalSAT"] = ComprobanteInfo.Total;

                gComprobanteSATENC["FormaDePagoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.FormaDePago), 500, string.Empty);
                gComprobanteSATENC["ConfirmacionSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.Confirmacion), 255, string.Empty);
                gComprobanteSATENC["TipoRelacionSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoTipoRelacion), 255, string.Empty);

                gComprobanteSATENC["CfdiRelacionadoUUIDSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoUUID), 4000, string.Empty);

                gComprobanteSATENC["ReceptorResidenciafiscalSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorResidenciafiscal), 255, string.Empty);
                gComprobanteSATENC["ReceptorNumRegIdTribSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorNumregidtrib), 255, string.Empty);
                gComprobanteSATENC["ReceptorUsoCFDISAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorUsoCFDI), 255, string.Empty);
                gComprobanteSATENC["SelloCFDSAT"] = Funciones.sqlEscape(ComprobanteInfo.SelloCFD);
                gComprobanteSATENC["SATSelloSAT"] = Funciones.sqlEscape(ComprobanteInfo.SelloSAT);
                gComprobanteSATENC["SATNoCertificadoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT), 500, string.Empty);

                gComprobanteSATENC["CantidadConLetraSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra), 500, string.Empty);
                gComprobanteSATENC["CondicionesDePagoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago), 255, string.Empty);

                this.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows.Add(gComprobanteSATENC);

                #endregion - Diseño de Info para Comprobantes -

                #region - Diseño de Info del Detalle de Comprobanes -

                // Detail lines are optional; a null or empty list adds none.
                if (ComprobanteInfo.Detalle != null && ComprobanteInfo.Detalle.Count > 0)
                {
                    foreach (CLS_gComprobanteDetalleInfo gComprobanteDetalle in ComprobanteInfo.Detalle)
                    {
                        DataRow gComprobanteSATDET = this.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.NewRow();

                        // Every detail line takes the header's IdComprobante as NUM_DOC and has
                        // CONT_DET 1. Lines are not numbered among themselves, and IdComprobante
                        // only advances once the whole document is done.
                        gComprobanteSATDET["NUM_DOC"] = this.IdComprobante;

                        gComprobanteSATDET["CVE_BLOQ"] = this.Cve_Comprobante;
                        gComprobanteSATDET["FHA_ALTA"] = System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                        gComprobanteSATDET["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                        gComprobanteSATDET["CONT_DET"] = 1;

                        gComprobanteSATDET["Cantidad"] = gComprobanteDetalle.Cantidad;
                        gComprobanteSATDET["Descripcion"] = Funciones.StringLimit(Funciones.sqlEscape(gComprobanteDetalle.Descripcion), 500, string.Empty);
                        gComprobanteSATDET["Importe"] = gComprobanteDetalle.Importe;
                        gComprobanteSATDET["noIdentificacion"] = Funciones.StringLimit(Funciones.sqlEscape(gComprobanteDetalle.NoIdentificacion), 500, string.Empty);
                        gComprobanteSATDET["unidad"] = Funciones.StringLimit(Funciones.sqlEscape(gComprobanteDetalle.Unidad), 500, string.Empty);
                        gComprobanteSATDET["valorUnitario"] = gComprobanteDetalle.valorUnitario;
                        gComprobanteSATDET["ClaveProducto"] = Funciones.StringLimit(Funciones.sqlEscape(gComprobanteDetalle.Clave), 500, string.Empty);
                        gComprobanteSATDET["ClaveProdServ"] = Funciones.StringLimit(Funciones.sqlEscape(gComprobanteDetalle.ClaveProdServ), 500, string.Empty);
                        gComprobanteSATDET["ClaveUnidad"] = Funciones.StringLimit(Funciones.sqlEscape(gComprobanteDetalle.ClaveUnidad), 500, string.Empty);
                        gComprobanteSATDET["DescuentoConcepto"] = gComprobanteDetalle.DescuentoC;
                        gComprobanteSATDET["TrasladoBase"] = gComprobanteDetalle.Tras_Base;
                        gComprobanteSATDET["TrasladoImpuesto"] = Funciones.StringLimit(Funciones.sqlEscape(gComprobanteDetalle.Tras_Impuesto), 500, string.Empty);
                        gComprobanteSATDET["TrasladoTipoFactor"] = Funciones.StringLimit(Funciones.sqlEscape(gComprobanteDetalle.Tras_TipoFactor), 500, string.Empty);
                        gComprobanteSATDET["TrasladoTasaoCuota"] = gComprobanteDetalle.Tras_TasaoCuota;
                        gComprobanteSATDET["TrasladoImporte"] = gComprobanteDetalle.Tras_Importe;
                        gComprobanteSATDET["IvaTraslado"] = gComprobanteDetalle.Tras_Iva;
                        gComprobanteSATDET["IEPSTraslado"] = gComprobanteDetalle.Tras_IEPS;
                        gComprobanteSATDET["RetencionBase"] = gComprobanteDetalle.Ret_Base;
                        gComprobanteSATDET["RetencionImpuesto"] = Funciones.StringLimit(Funciones.sqlEscape(gComprobanteDetalle.Ret_Impuesto), 500, string.Empty);
                        gComprobanteSATDET["RetencionTipoFactor"] = Funciones.StringLimit(Funciones.sqlEscape(gComprobanteDetalle.Ret_TipoFactor), 500, string.Empty);
                        gComprobanteSATDET["RetencionTasaoCuota"] = gComprobanteDetalle.Ret_TasaoCuota;
                        gComprobanteSATDET["RetencionImporte"] = gComprobanteDetalle.Ret_Importe;

                        this.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Add(gComprobanteSATDET);
                    }
                }
                #endregion - Diseño de Info del Detalle de Comprobanes -

                #region - Diseño de Info para Impuestos Trsladados -

                // ImpuestosTrasladados must not be null. Each tax gets its own NUM_DOC from
                // IdImpuestoTras, which advances once per row.
                foreach (CLS_ImpuestosTrasladosInfo lsImpuestosTrasladosInfo in ImpuestosTrasladados)
                {
                    DataRow gImpuestoTraslado = this.BooksList.Find(x => x.BookName == "Aud_ImpuestosTraslados").DataContent.NewRow();

                    gImpuestoTraslado["NUM_DOC"] = this.IdImpuestoTras;
                    // Although the column is named IdComprobante, it holds the gMaestraSat number,
                    // and InsertBooksSAT shifts it by the gMaestraSat folio.
                    gImpuestoTraslado["IdComprobante"] = this.IdMaestra;

                    gImpuestoTraslado["CVE_BLOQ"] = this.Cve_ImpuestoTras;
                    gImpuestoTraslado["FHA_ALTA"] = System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                    gImpuestoTraslado["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                    gImpuestoTraslado["NUMDOCPADRE"] = 0;
                    gImpuestoTraslado["BLQPADRE"] = 0;
                    gImpuestoTraslado["CONT_ENC"] = 1;

                    gImpuestoTraslado["impuesto"] = Funciones.StringLimit(Funciones.sqlEscape(lsImpuestosTrasladosInfo.impuesto), 250, string.Empty);
                    // The rate is text and is copied as it is.
                    gImpuestoTraslado["tasa"] = lsImpuestosTrasladosInfo.tasa;
                    gImpuestoTraslado["importe"] = lsImpuestosTrasladosInfo.importe;

                    this.BooksList.Find(x => x.BookName == "Aud_ImpuestosTraslados").DataContent.Rows.Add(gImpuestoTraslado);
                    ++this.IdImpuestoTras;
                }
                #endregion - Diseño de Info para Impuestos Trsladados -

                #region - Diseño de Info para Impuestos Retenidos -

                // Same scheme for withheld taxes: rows are numbered by IdImpuestoRet and linked to
                // the header by IdMaestra, and they carry no rate.
                foreach (CLS_ImpuestosRetencionesInfo lsImpuestosRetencionesInfo in ImpuestosRetenidos)
                {
                    DataRow gImpuestoRetenido = this.BooksList.Find(x => x.BookName == "Aud_ImpuestosRetenciones").DataContent.NewRow();

                    gImpuestoRetenido["NUM_DOC"] = this.IdImpuestoRet;
                    gImpuestoRetenido["IdComprobante"] = this.IdMaestra;

                    gImpuestoRetenido["CVE_BLOQ"] = this.Cve_ImpuestoRet;
                    gImpuestoRetenido["FHA_ALTA"] = System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                    gImpuestoRetenido["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                    gImpuestoRetenido["NUMDOCPADRE"] = 0;
                    gImpuestoRetenido["BLQPADRE"] = 0;
                    gImpuestoRetenido["CONT_ENC"] = 1;

                    gImpuestoRetenido["impuesto"] = Funciones.StringLimit(Funciones.sqlEscape(lsImpuestosRetencionesInfo.impuesto), 250, string.Empty);
                    gImpuestoRetenido["importe"] = lsImpuestosRetencionesInfo.importe;

                    this.BooksList.Find(x => x.BookName == "Aud_ImpuestosRetenciones").DataContent.Rows.Add(gImpuestoRetenido);
                    ++this.IdImpuestoRet;
                }
                #endregion - Diseño de Info para Impuestos Retenidos -

                // Payment rows are only built when Pagos has entries.
                if (Pagos.Count > 0)
                {
                    #region - Diseño de Info para Pagos -

                    foreach (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATInfo lsPagoSATInfo in Pagos)
                    {
                        DataRow ComplementosPagosPago = this.BooksList.Find(x => x.BookName == "ComplementosPagosPago").DataContent.NewRow();

                        // A payment row links to the header through OperacionIdSAT = IdMaestra.
                        ComplementosPagosPago["NUM_DOC"] = this.IdPago;

                        ComplementosPagosPago["OperacionIdSAT"] = this.IdMaestra;

                        ComplementosPagosPago["CVE_BLOQ"] = this.Cve_Pago;
                        ComplementosPagosPago["FHA_ALTA"] = System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                        ComplementosPagosPago["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                        ComplementosPagosPago["NUMDOCPADRE"] = 0;
                        ComplementosPagosPago["BLQPADRE"] = 0;
                        ComplementosPagosPago["CONT_ENC"] = 1;

                        // CadPagoSAT is escaped but has no length limit, unlike the other payment
                        // fields.
                        ComplementosPagosPago["CadPagoSAT"] = Funciones.sqlEscape(lsPagoSATInfo.CadPago);
                        ComplementosPagosPago["CertPagoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsPagoSATInfo.CertPago), 500, string.Empty);
                        ComplementosPagosPago["CtaBeneficiarioSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsPagoSATInfo.CtaBeneficiario), 50, string.Empty);
                        ComplementosPagosPago["CtaOrdenanteSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsPagoSATInfo.CtaOrdenante), 50, string.Empty);
                        // Here the payment date is stored as escaped text, while the header
                        // received the parsed date.
                        ComplementosPagosPago["FechaPagoSAT"] = Funciones.sqlEscape(lsPagoSATInfo.FechaPago);
                        ComplementosPagosPago["FormaDePagoPSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsPagoSATInfo.FormaDePagoP), 50, string.Empty);
                        ComplementosPagosPago["MonedaPSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsPagoSATInfo.MonedaP), 50, string.Empty);
                        ComplementosPagosPago["MontoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsPagoSATInfo.Monto), 50, string.Empty);
                        ComplementosPagosPago["NomBancoOrdExtSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsPagoSATInfo.NomBancoOrdExt), 300, string.Empty);
                        ComplementosPagosPago["NumOperacionSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsPagoSATInfo.NumOperacion), 100, string.Empty);
                        ComplementosPagosPago["RFCSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsPagoSATInfo.RFC), 50, string.Empty);
                        ComplementosPagosPago["RfcEmisorCtaBenSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsPagoSATInfo.RfcEmisorCtaBen), 50, string.Empty);
                        ComplementosPagosPago["RfcEmisorCtaOrdSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsPagoSATInfo.RfcEmisorCtaOrd), 50, string.Empty);
                        ComplementosPagosPago["SelloPagoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsPagoSATInfo.SelloPago), 500, string.Empty);
                        ComplementosPagosPago["TipoCadPagoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsPagoSATInfo.TipoCadPago), 50, string.Empty);
                        ComplementosPagosPago["TipoCambioPSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsPagoSATInfo.TipoCambioP), 50, string.Empty);

                        this.BooksList.Find(x => x.BookName == "ComplementosPagosPago").DataContent.Rows.Add(ComplementosPagosPago);

                        // IdPago advances right after the row is added, so the child rows below
                        // use IdPago - 1, the number just given to this payment. Example: with
                        // IdPago at 4, the payment row gets 4, the counter becomes 5, and each
                        // related document links to 4.
                        this.IdPago += 1;

                        #region - Diseño de Info para Documentos Relacionados en el Pago -

                        // Documentos must be a list, which may be empty; a null list throws and
                        // fails the document. Impuestos is checked below and may be null.
                        foreach (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_DoctoRelacionadoSATInfo lsDoctoRelacionadoSATInfo in lsPagoSATInfo.Documentos)
                        {
                            DataRow ComplementosPagosDoctoRelacionado = this.BooksList.Find(x => x.BookName == "ComplementosPagosDoctoRelacionado").DataContent.NewRow();

                            ComplementosPagosDoctoRelacionado["NUM_DOC"] = this.IdPagoDocto;

                            ComplementosPagosDoctoRelacionado["OperacionIdSAT"] = this.IdPago - 1;

                            ComplementosPagosDoctoRelacionado["CVE_BLOQ"] = this.Cve_PagoDocto;
                            ComplementosPagosDoctoRelacionado["FHA_ALTA"] = System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            ComplementosPagosDoctoRelacionado["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                            ComplementosPagosDoctoRelacionado["NUMDOCPADRE"] = 0;
                            ComplementosPagosDoctoRelacionado["BLQPADRE"] = 0;
                            ComplementosPagosDoctoRelacionado["CONT_ENC"] = 1;

                            ComplementosPagosDoctoRelacionado["FolioSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsDoctoRelacionadoSATInfo.Folio), 50, string.Empty);
                            ComplementosPagosDoctoRelacionado["IdDocumentoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsDoctoRelacionadoSATInfo.IdDocumento), 50, string.Empty);
                            ComplementosPagosDoctoRelacionado["ImpPagadoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsDoctoRelacionadoSATInfo.ImpPagado), 50, string.Empty);
                            ComplementosPagosDoctoRelacionado["ImpSaldoAntSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsDoctoRelacionadoSATInfo.ImpSaldoAnt), 50, string.Empty);
                            ComplementosPagosDoctoRelacionado["ImpSaldoInsolutoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsDoctoRelacionadoSATInfo.ImpSaldoInsoluto), 50, string.Empty);
                            ComplementosPagosDoctoRelacionado["MetodoDePagoDRSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsDoctoRelacionadoSATInfo.MetodoDePagoDR), 50, string.Empty);
                            ComplementosPagosDoctoRelacionado["MonedaDRSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsDoctoRelacionadoSATInfo.MonedaDR), 50, string.Empty);
                            ComplementosPagosDoctoRelacionado["NumParcialidadSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsDoctoRelacionadoSATInfo.NumParcialidad), 50, string.Empty);
                            ComplementosPagosDoctoRelacionado["SerieSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsDoctoRelacionadoSATInfo.Serie), 50, string.Empty);
                            ComplementosPagosDoctoRelacionado["TipoCambioDRSAT"] = Funciones.StringLimit(Funciones.sqlEscape(lsDoctoRelacionadoSATInfo.TipoCambioDR), 50, string.Empty);

                            this.BooksList.Find(x => x.BookName == "ComplementosPagosDoctoRelacionado").DataContent.Rows.Add(ComplementosPagosDoctoRelacionado);

                            this.IdPagoDocto += 1;
                        }

                        #endregion - Diseño de Info para Documentos Relacionados en el Pago -

                        #region - Diseño de Info para Impuestos en el Pago -

                        // Each payment tax row is the parent of the withheld and transferred lines
                        // added inside this loop.
                        if (lsPagoSATInfo.Impuestos != null)
                            foreach (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_ImpuestosSATInfo lsImpuestosSATInfo in lsPagoSATInfo.Impuestos)
                            {
                                DataRow ComplementosPagosImpuestos = this.BooksList.Find(x => x.BookName == "ComplementosPagosImpuestos").DataContent.NewRow();

                                ComplementosPagosImpuestos["NUM_DOC"] = this.IdPagoImpuesto;
                                ComplementosPagosImpuestos["OperacionIdSAT"] = this.IdPago - 1;

                                ComplementosPagosImpuestos["CVE_BLOQ"] = this.Cve_PagoImpuesto;
                                ComplementosPagosImpuestos["FHA_ALTA"] = System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                ComplementosPagosImpuestos["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                                ComplementosPagosImpuestos["NUMDOCPADRE"] = 0;
                                ComplementosPagosImpuestos["BLQPADRE"] = 0;
                                ComplementosPagosImpuestos["CONT_ENC"] = 1;

                                ComplementosPagosImpuestos["TotalImpuestosRetenidosSAT"] = Funciones.sqlEscape(lsImpuestosSATInfo.TotalImpuestosRetenidos);
                                ComplementosPagosImpuestos["TotalImpuestosTrasladadosSAT"] = Funciones.sqlEscape(lsImpuestosSATInfo.TotalImpuestosTrasladados);

                                this.BooksList.Find(x => x.BookName == "ComplementosPagosImpuestos").DataContent.Rows.Add(ComplementosPagosImpuestos);

                                // The same post-increment link is used here: the Retenciones and
                                // Traslados below store IdPagoImpuesto - 1, the tax row just
                                // added. Both lists must be non-null.
                                this.IdPagoImpuesto += 1;

                                #region - Diseño de Info para Retenciones en el Pago -

                                foreach (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_RetencionSATInfo lsRetencionSATInfo in lsImpuestosSATInfo.Retenciones)
                                {
                                    DataRow ComplementosPagosRetencion = this.BooksList.Find(x => x.BookName == "ComplementosPagosRetencion").DataContent.NewRow();

                                    ComplementosPagosRetencion["NUM_DOC"] = this.IdPagoRet;

                                    ComplementosPagosRetencion["OperacionIdSAT"] = this.IdPagoImpuesto - 1;

                                    ComplementosPagosRetencion["CVE_BLOQ"] = this.Cve_PagoRet;
                                    ComplementosPagosRetencion["FHA_ALTA"] = System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                    ComplementosPagosRetencion["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                                    ComplementosPagosRetencion["NUMDOCPADRE"] = 0;
                                    ComplementosPagosRetencion["BLQPADRE"] = 0;
                                    ComplementosPagosRetencion["CONT_ENC"] = 1;

                                    ComplementosPagosRetencion["ImporteSAT"] = Funciones.sqlEscape(lsRetencionSATInfo.Importe);
                                    ComplementosPagosRetencion["ImpuestoSAT"] = Funciones.sqlEscape(lsRetencionSATInfo.Impuesto);

                                    this.BooksList.Find(x => x.BookName == "ComplementosPagosRetencion").DataContent.Rows.Add(ComplementosPagosRetencion);

                                    this.IdPagoRet += 1;
                                }
                                #endregion - Diseño de Info para Retenciones en el Pago -

                                #region - Diseño de Info para Traslados en el Pago -

                                foreach (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_TrasladoSATInfo lsTrasladoSATInfo in lsImpuestosSATInfo.Traslados)
                                {
                                    DataRow ComplementosPagosTraslado = this.BooksList.Find(x => x.BookName == "ComplementosPagosTraslado").DataContent.NewRow();

                                    ComplementosPagosTraslado["NUM_DOC"] = this.IdPagoTras;
                                    ComplementosPagosTraslado["OperacionIdSAT"] = this.IdPagoImpuesto - 1;
                                    ComplementosPagosTraslado["CVE_BLOQ"] = this.Cve_PagoTras;
                                    ComplementosPagosTraslado["FHA_ALTA"] = System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                    ComplementosPagosTraslado["USUARIO"] = GLOBAL.gUsuario.Iniciales; ;
                                    ComplementosPagosTraslado["NUMDOCPADRE"] = 0;
                                    ComplementosPagosTraslado["BLQPADRE"] = 0;
                                    ComplementosPagosTraslado["CONT_ENC"] = 1;

                                    ComplementosPagosTraslado["ImporteSAT"] = Funciones.sqlEscape(lsTrasladoSATInfo.Importe);
                                    ComplementosPagosTraslado["ImpuestoSAT"] = Funciones.sqlEscape(lsTrasladoSATInfo.Impuesto);
                                    ComplementosPagosTraslado["TasaOCuotaSAT"] = Funciones.sqlEscape(lsTrasladoSATInfo.TasaOCuota);
                                    ComplementosPagosTraslado["TipoFactorSAT"] = Funciones.sqlEscape(lsTrasladoSATInfo.TipoFactor);

                                    this.BooksList.Find(x => x.BookName == "ComplementosPagosTraslado").DataContent.Rows.Add(ComplementosPagosTraslado);

                                    this.IdPagoTras += 1;
                                }
                                #endregion - Diseño de Info para Traslados en el Pago -

                            }
                        #endregion - Diseño de Info para Impuestos en el Pago -
                    }
                    #endregion - Diseño de Info para Pagos -
                }

                // Foreign-trade data is optional; a null or empty list adds nothing.
                if (ComercioExterior != null && ComercioExterior.Count > 0)
                {
                    #region - Diseño de Info para ComercioExterior -
                    foreach(CLS_ComercioExteriorSATInfo lsComercioExteriorSATInfo in ComercioExterior)
                    {
                        DataRow ComercioExteriorSAT = this.BooksList.Find(x => x.BookName == "ComercioExteriorSAT").DataContent.NewRow();

                        ComercioExteriorSAT["NUM_DOC"] = this.IdComercioExteriorSAT;
                        // The foreign-trade row links to the header through IdMaestra, as payments
                        // do.
                        ComercioExteriorSAT["OperacionIdSAT"] = this.IdMaestra;
                        ComercioExteriorSAT["CVE_BLOQ"] = this.Cve_ComercioExteriorSAT;
                        ComercioExteriorSAT["FHA_ALTA"] = System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                        ComercioExteriorSAT["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                        ComercioExteriorSAT["NUMDOCPADRE"] = 0;
                        ComercioExteriorSAT["BLQPADRE"] = 0;
                        ComercioExteriorSAT["CONT_ENC"] = 1;

                        ComercioExteriorSAT["VersionSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Version);
                        ComercioExteriorSAT["TipoOperacionSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.TipoOperacion);
                        ComercioExteriorSAT["ClaveDePedimentoSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.ClaveDePedimento);
                        ComercioExteriorSAT["NumCertificadoOrigenSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.NumCertificadoOrigen);
                        ComercioExteriorSAT["NumeroExportadorConfiableSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.NumeroExportadorConfiable);
                        ComercioExteriorSAT["IncotermSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Incoterm);
                        ComercioExteriorSAT["MotivoTrasladoSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.MotivoTraslado);
                        // Nullable values without a value are stored as 0, and a zero USD exchange
                        // rate is stored as 1.
                        ComercioExteriorSAT["CertificadoOrigenSAT"] = lsComercioExteriorSATInfo.CertificadoOrigen.HasValue == true ? lsComercioExteriorSATInfo.CertificadoOrigen : 0;
                        ComercioExteriorSAT["SubdivisionSAT"] = lsComercioExteriorSATInfo.Subdivision.HasValue == true ? lsComercioExteriorSATInfo.Subdivision : 0;
                        ComercioExteriorSAT["TipoCambioUSDSAT"] = lsComercioExteriorSATInfo.TipoCambioUSD != 0 ? lsComercioExteriorSATInfo.TipoCambioUSD : 1;
                        ComercioExteriorSAT["TotalUSDSAT"] = lsComercioExteriorSATInfo.TotalUSD != 0 ? lsComercioExteriorSATInfo.TotalUSD : 0;
                        ComercioExteriorSAT["ObservacionesSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Observaciones);
                        // Propietario, Emisor, Receptor, Destinatario and their Domicilio objects
                        // are used directly, so each must be present. A missing one throws and
                        // ends the document with an error message.
                        ComercioExteriorSAT["PropietarioNumRegIdTribSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Propietario.NumRegIdTrib);
                        ComercioExteriorSAT["PropietarioResidenciaFiscalSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Propietario.ResidenciaFiscal);
                        ComercioExteriorSAT["EmisorCurpSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Emisor.Curp);
                        ComercioExteriorSAT["EmisorCalleSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Emisor.Domicilio.Calle);
                        ComercioExteriorSAT["EmisorNumeroExteriorSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Emisor.Domicilio.NumeroExterior);
                        ComercioExteriorSAT["EmisorNumeroInteriorSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Emisor.Domicilio.NumeroInterior);
                        ComercioExteriorSAT["EmisorColoniaSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Emisor.Domicilio.Colonia);
                        ComercioExteriorSAT["EmisorLocalidadSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Emisor.Domicilio.Localidad);
                        ComercioExteriorSAT["EmisorReferenciaSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Emisor.Domicilio.Referencia);
                        ComercioExteriorSAT["EmisorMunicipioSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Emisor.Domicilio.Municipio);
                        ComercioExteriorSAT["EmisorEstadoSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Emisor.Domicilio.Estado);
                        ComercioExteriorSAT["EmisorPaisSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Emisor.Domicilio.Pais);
                        ComercioExteriorSAT["EmisorCodigoPostalSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Emisor.Domicilio.CodigoPostal);
                        ComercioExteriorSAT["ReceptorCurpSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Receptor.Curp);
                        ComercioExteriorSAT["ReceptorNumRegIdTribSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Receptor.NumRegIdTrib);
                        ComercioExteriorSAT["ReceptorCalleSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Receptor.Domicilio.Calle);
                        ComercioExteriorSAT["ReceptorNumeroExteriorSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Receptor.Domicilio.NumeroExterior);
                        ComercioExteriorSAT["ReceptorNumeroInteriorSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Receptor.Domicilio.NumeroInterior);
                        ComercioExteriorSAT["ReceptorColoniaSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Receptor.Domicilio.Colonia);
                        ComercioExteriorSAT["ReceptorLocalidadSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Receptor.Domicilio.Localidad);
                        ComercioExteriorSAT["ReceptorReferenciaSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Receptor.Domicilio.Referencia);
                        ComercioExteriorSAT["ReceptorMunicipioSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Receptor.Domicilio.Municipio);
                        ComercioExteriorSAT["ReceptorEstadoSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Receptor.Domicilio.Estado);
                        ComercioExteriorSAT["ReceptorPaisSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Receptor.Domicilio.Pais);
                        ComercioExteriorSAT["ReceptorCodigoPostalSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Receptor.Domicilio.CodigoPostal);
                        ComercioExteriorSAT["DestinatarioCurpSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Destinatario.Curp);
                        ComercioExteriorSAT["DestinatarioNumRegIdTribSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Destinatario.NumRegIdTrib);
                        ComercioExteriorSAT["DestinatarioRfcSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Destinatario.Rfc);
                        ComercioExteriorSAT["DestinatarioNombreSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Destinatario.Nombre);
                        ComercioExteriorSAT["DestinatarioCalleSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Destinatario.Domicilio.Calle);
                        ComercioExteriorSAT["DestinatarioNumeroExteriorSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Destinatario.Domicilio.NumeroExterior);
                        ComercioExteriorSAT["DestinatarioNumeroInteriorSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Destinatario.Domicilio.NumeroInterior);
                        ComercioExteriorSAT["DestinatarioColoniaSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Destinatario.Domicilio.Colonia);
                        ComercioExteriorSAT["DestinatarioLocalidadSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Destinatario.Domicilio.Localidad);
                        ComercioExteriorSAT["DestinatarioReferenciaSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Destinatario.Domicilio.Referencia);
                        ComercioExteriorSAT["DestinatarioMunicipioSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Destinatario.Domicilio.Municipio);
                        ComercioExteriorSAT["DestinatarioEstadoSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Destinatario.Domicilio.Estado);
                        ComercioExteriorSAT["DestinatarioPaisSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Destinatario.Domicilio.Pais);
                        ComercioExteriorSAT["DestinatarioCodigoPostalSAT"] = Funciones.sqlEscape(lsComercioExteriorSATInfo.Destinatario.Domicilio.CodigoPostal);

                        this.BooksList.Find(x => x.BookName == "ComercioExteriorSAT").DataContent.Rows.Add(ComercioExteriorSAT);

                        // The counter advances before the goods loop, so each goods row links to
                        // IdComercioExteriorSAT - 1.
                        this.IdComercioExteriorSAT += 1;

                        #region -  Diseño de Info para Mercancias de ComercioExterior -

                        foreach(CLS_MercanciaSATInfo Mercancia in lsComercioExteriorSATInfo.Mercancias)
                        {
                            DataRow MercanciaSAT = this.BooksList.Find(x => x.BookName == "ComercioExteriorMercanciaSAT").DataContent.NewRow();

                            // Goods rows are numbered from IdComercioExteriorMercanciaSAT. The
                            // descriptions below link to that counter minus 1, after its
                            // increment.
                            MercanciaSAT["Num_Doc"] = this.IdComercioExteriorMercanciaSAT;
                            MercanciaSAT["OperacionIdSAT"] = this.IdComercioExteriorSAT - 1;
                            MercanciaSAT["CVE_BLOQ"] = this.Cve_ComercioExteriorMercanciaSAT;
                            MercanciaSAT["FHA_ALTA"] = System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            MercanciaSAT["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                            MercanciaSAT["NUMDOCPADRE"] = 0;
                            MercanciaSAT["BLQPADRE"] = 0;
                            MercanciaSAT["CONT_ENC"] = 1;

                            MercanciaSAT["NoIdentificacionSAT"] = Funciones.sqlEscape(Mercancia.NoIdentificacion);
                            MercanciaSAT["FraccionArancelariaSAT"] = Funciones.sqlEscape(Mercancia.FraccionArancelaria);
                            MercanciaSAT["UnidadAduanaSAT"] = Funciones.sqlEscape(Mercancia.UnidadAduana);
                            MercanciaSAT["CantidadAduanaSAT"] = Mercancia.CantidadAduana;
                            MercanciaSAT["ValorUnitarioAduanaSAT"] = Mercancia.ValorUnitarioAduana;
                            MercanciaSAT["ValorDolaresSAT"] = Mercancia.ValorDolares;
                            
                            this.BooksList.Find(x => x.BookName == "ComercioExteriorMercanciaSAT").DataContent.Rows.Add(MercanciaSAT);

                            this.IdComercioExteriorMercanciaSAT += 1;

                            #region - Diseño de Info para desccripción especifica en Mercancías de ComercioExterior -
                            // DescripcionesEspecificas must be a list, which may be empty.
                            foreach(CLS_DescipcionEspecificaSATInfo lsDescipcionEspecificaSATInfo in Mercancia.DescripcionesEspecificas)
                            {
                                DataRow MercanciaDescripcionEspecificaSAT = this.BooksList.Find(x => x.BookName == "MercanciaDescripcionEspecificaSAT").DataContent.NewRow();

                                MercanciaDescripcionEspecificaSAT["NUM_DOC"] = this.IdMercanciaDescripcionEspecificaSAT;
                                MercanciaDescripcionEspecificaSAT["OperacionIdSAT"] = this.IdComercioExteriorMercanciaSAT - 1;
                                MercanciaDescripcionEspecificaSAT["CVE_BLOQ"] = this.Cve_MercanciaDescripcionEspecificaSAT;
                                MercanciaDescripcionEspecificaSAT["FHA_ALTA"] = System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                MercanciaDescripcionEspecificaSAT["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                                MercanciaDescripcionEspecificaSAT["NUMDOCPADRE"] = 0;
                                MercanciaDescripcionEspecificaSAT["BLQPADRE"] = 0;
                                MercanciaDescripcionEspecificaSAT["CONT_ENC"] = 1;

                                MercanciaDescripcionEspecificaSAT["MarcaSAT"] = Funciones.sqlEscape(lsDescipcionEspecificaSATInfo.Marca);
                                MercanciaDescripcionEspecificaSAT["ModeloSAT"] = Funciones.sqlEscape(lsDescipcionEspecificaSATInfo.Modelo);
                                MercanciaDescripcionEspecificaSAT["SubModeloSAT"] = Funciones.sqlEscape(lsDescipcionEspecificaSATInfo.SubModelo);
                                MercanciaDescripcionEspecificaSAT["NumeroSerieSAT"] = Funciones.sqlEscape(lsDescipcionEspecificaSATInfo.NumeroSerie);

                                this.BooksList.Find(x => x.BookName == "MercanciaDescripcionEspecificaSAT").DataContent.Rows.Add(MercanciaDescripcionEspecificaSAT);

                                this.IdMercanciaDescripcionEspecificaSAT += 1;
                            }
                            #endregion - Diseño de Info para desccripción especifica en Mercancías de ComercioExterior -
                        }
                        #endregion - Diseño de Info para Mercancias de ComercioExterior -
                    }
                    #endregion - Diseño de Info para ComercioExterior -
                }

                // These two counters advance once per document, and only on success. After an
                // exception they keep their values, while counters already advanced inside the
                // loops are not rolled back.
                this.IdMaestra          += 1;
                this.IdComprobante      += 1;

                return string.Empty;
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        /// <summary>
        /// Finishes the log rows in the gBitacoraSAT book and bulk-copies them to
        /// BitacoraTableName. NUM_DOC is shifted by the folio returned for gBitacoraSAT, an empty
        /// MessageSAT takes Mssg, and the link to gMaestraSat is rebuilt. Every exception is
        /// swallowed, so the caller gets no sign of failure.
        /// </summary>
        public void InsertBitacoraSAT(string Mssg)
        {
            try
            {
                CLS_gMaestraSAT_DAL InvoiceData = new CLS_gMaestraSAT_DAL();

                // GetFolio's result becomes the base that is added to each log NUM_DOC.
                // GetFolioOnly's result is the header number from which the OK links are counted
                // back.
                this.IdBitacora = InvoiceData.GetFolio("gBitacoraSAT", this.IdBitacora);
                int IdLastInserted = InvoiceData.GetFolioOnly("gMaestraSat");

                // recordCount starts at the row count and drops by one per row, so with Mssg OK
                // the rows get consecutive header numbers ending just below IdLastInserted.
                // Example: 3 rows and IdLastInserted 100 give 97, 98 and 99.
                int recordCount = this.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent.Rows.Count;

                foreach (DataRow log in this.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent.Rows)
                {
                    // The original link is read before it is overwritten. A negative stored link
                    // is later restored as its absolute value, for example -45 becomes 45, and
                    // this replaces the computed or zero value.
                    int idGMaestra = log["IdgMaestraSAT"] != DBNull.Value ? Convert.ToInt32(log["IdgMaestraSAT"].ToString()) : 0;

                    // Like the book rows, log NUM_DOC values are relative and get the folio added
                    // here.
                    log["NUM_DOC"] = this.IdBitacora + Convert.ToInt32(log["NUM_DOC"].ToString());
                    
                    // Rows that already carry a message keep it; only empty or null messages take
                    // Mssg.
                    log["MessageSAT"] = (log["MessageSAT"] == DBNull.Value || string.IsNullOrEmpty(log["MessageSAT"].ToString())) ? Mssg : log["MessageSAT"];
                    // Any Mssg other than exactly OK sets the link to 0.
                    log["IdgMaestraSAT"] = (Mssg == "OK") ? IdLastInserted - recordCount : 0;

                    if (idGMaestra < 0)
                        log["IdgMaestraSAT"] = idGMaestra * -1;

                    recordCount--;
                }

                // BulkIns throws on failure, and the empty catch below hides the error.
                BulkIns(this.BitacoraTableName, this.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent);
            }
            catch { return; }
        }

        /// <summary>
        /// Writes everything BuildDataSATBooks collected. First each counter is exchanged for a
        /// folio, then every relative number and link is shifted by the folio of the table it
        /// points to, and finally each book is bulk-copied to its destination. The shifting must
        /// run once, after the folios are fetched; running it again would add the folios twice.
        /// Returns empty on success or the first exception's message.
        /// </summary>
        public string InsertBooksSAT()
        {
            try
            {
                //obteniendo las cantidades del folio comercial de todas las cuentas
                CLS_gMaestraSAT_DAL InvoiceData = new CLS_gMaestraSAT_DAL();

                // The current counter is passed to GetFolio and replaced by the returned value; if
                // the counter started at 0, it equals the number of rows built. The rows are then
                // shifted by that value. Example: three headers numbered 0, 1 and 2 with a
                // returned 500 become 500, 501 and 502.
                this.IdMaestra                          = InvoiceData.GetFolio("gMaestraSat", this.IdMaestra);
                this.IdComprobante                      = InvoiceData.GetFolio("gComprobanteSATENC", this.IdComprobante);
                this.IdImpuestoTras                     = InvoiceData.GetFolio("Aud_ImpuestosTraslados", this.IdImpuestoTras);
                this.IdImpuestoRet                      = InvoiceData.GetFolio("Aud_ImpuestosRetenciones", this.IdImpuestoRet);
                // The folio keys are table-side names such as ComplementosPagosPagoSAT, which
                // differ from the BooksList keys used below.
                this.IdPago                             = InvoiceData.GetFolio("ComplementosPagosPagoSAT", this.IdPago);
                this.IdPagoDocto                        = InvoiceData.GetFolio("ComplementosPagosDoctoRelacionadoSAT", this.IdPagoDocto);
                this.IdPagoImpuesto                     = InvoiceData.GetFolio("ComplementosPagosImpuestosSAT", this.IdPagoImpuesto);
                this.IdPagoTras                         = InvoiceData.GetFolio("ComplementosPagosTrasladoSAT", this.IdPagoTras);
                this.IdPagoRet                          = InvoiceData.GetFolio("ComplementosPagosRetencionSAT", this.IdPagoRet);
                this.IdRecibo                           = InvoiceData.GetFolio("gRecibosSAT", this.IdRecibo);
                this.IdComercioExteriorSAT              = InvoiceData.GetFolio("ComercioExteriorSAT", this.IdComercioExteriorSAT);
                this.IdComercioExteriorMercanciaSAT     = InvoiceData.GetFolio("ComercioExteriorMercanciaSAT", this.IdComercioExteriorMercanciaSAT);
                this.IdMercanciaDescripcionEspecificaSAT =InvoiceData.GetFolio("MercanciaDescripcionEspecificaSAT",this.IdMercanciaDescripcionEspecificaSAT);

                #region - Normalización de números finales/iniciales a insertar en tablas temporales -

                // Each stored number or link is shifted by the folio of the table it refers to:
                // header links by the gMaestraSat folio, payment links by the payment folio, and
                // so on.
                foreach (DataRow row in this.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows)
                    row["Num_doc"] = this.IdMaestra + Convert.ToInt32(row["Num_doc"].ToString());

                foreach (DataRow row in this.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows)
                {
                    row["Num_Doc"]      = this.IdComprobante    + Convert.ToInt32(row["Num_Doc"].ToString());
                    row["IdgMaestraSAT"]= this.IdMaestra        + Convert.ToInt32(row["IdgMaestraSAT"].ToString());
                }

                // Detail lines carry their header's comprobante number, so they take the same
                // shift as gComprobanteSATENC's Num_Doc.
                foreach (DataRow row in this.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows)
                    row["NUM_DOC"]      = this.IdComprobante    + Convert.ToInt32(row["NUM_DOC"].ToString());

                foreach (DataRow row in this.BooksList.Find(x => x.BookName == "Aud_ImpuestosTraslados").DataContent.Rows)
                {
                    row["NUM_DOC"]          = this.IdImpuestoTras   + Convert.ToInt32(row["NUM_DOC"].ToString());
                    // This link was filled from IdMaestra, so it takes the gMaestraSat folio.
                    row["IdComprobante"]    = this.IdMaestra        + Convert.ToInt32(row["IdComprobante"].ToString());
                }

                foreach (DataRow row in this.BooksList.Find(x => x.BookName == "Aud_ImpuestosRetenciones").DataContent.Rows)
                {
                    row["NUM_DOC"]          = this.IdImpuestoRet + Convert.ToInt32(row["NUM_DOC"].ToString());
                    row["IdComprobante"]    = this.IdMaestra     + Convert.ToInt32(row["IdComprobante"].ToString());
                }

                foreach (DataRow row in this.BooksList.Find(x => x.BookName == "ComplementosPagosPago").DataContent.Rows)
                {
                    row["NUM_DOC"] = this.IdPago + Convert.ToInt32(row["NUM_DOC"].ToString());
                    row["OperacionIdSAT"] = this.IdMaestra + Convert.ToInt32(row["OperacionIdSAT"].ToString());
                }

                foreach (DataRow row in this.BooksList.Find(x => x.BookName == "ComplementosPagosDoctoRelacionado").DataContent.Rows)
                {
                    row["NUM_DOC"] = this.IdPagoDocto + Convert.ToInt32(row["NUM_DOC"].ToString());
                    // Related documents and payment taxes point at payments, so their links take
                    // the payment folio.
                    row["OperacionIdSAT"] = this.IdPago + Convert.ToInt32(row["OperacionIdSAT"].ToString());
                }

                foreach (DataRow row in this.BooksList.Find(x => x.BookName == "ComplementosPagosImpuestos").DataContent.Rows)
                {
                    row["NUM_DOC"] = this.IdPagoImpuesto + Convert.ToInt32(row["NUM_DOC"].ToString());
                    row["OperacionIdSAT"] = this.IdPago + Convert.ToInt32(row["OperacionIdSAT"].ToString());
                }

                foreach (DataRow row in this.BooksList.Find(x => x.BookName == "ComplementosPagosTraslado").DataContent.Rows)
                {
                    row["NUM_DOC"] = this.IdPagoTras + Convert.ToInt32(row["NUM_DOC"].ToString());
                    // Transferred and withheld lines point at payment tax rows, so their links
                    // take the IdPagoImpuesto folio.
                    row["OperacionIdSAT"] = this.IdPagoImpuesto + Convert.ToInt32(row["OperacionIdSAT"].ToString());
                }

                foreach (DataRow row in this.BooksList.Find(x => x.BookName == "ComplementosPagosRetencion").DataContent.Rows)
                {
                    row["NUM_DOC"] = this.IdPagoRet + Convert.ToInt32(row["NUM_DOC"].ToString());
                    row["OperacionIdSAT"] = this.IdPagoImpuesto + Convert.ToInt32(row["OperacionIdSAT"].ToString());
                }

                foreach (DataRow row in this.BooksList.Find(x => x.BookName == "gRecibosSAT").DataContent.Rows)
                {
                    row["NUM_DOC"]          = this.IdRecibo     + Convert.ToInt32(row["NUM_DOC"].ToString());
                    // Receipts link to comprobantes, so ComprobanteIdSAT takes the IdComprobante
                    // folio.
                    row["ComprobanteIdSAT"] = this.IdComprobante+ Convert.ToInt32(row["ComprobanteIdSAT"].ToString());
                }

                foreach (DataRow row in this.BooksList.Find(x => x.BookName == "ComercioExteriorSAT").DataContent.Rows)
                {
                    row["NUM_DOC"]          = this.IdComercioExteriorSAT + Convert.ToInt32(row["NUM_DOC"].ToString());
                    row["OperacionIdSAT"]   = this.IdMaestra             + Convert.ToInt32(row["OperacionIdSAT"].ToString());
                }

                foreach (DataRow row in this.BooksList.Find(x => x.BookName == "ComercioExteriorMercanciaSAT").DataContent.Rows)
                {
                    row["Num_Doc"]          = this.IdComercioExteriorMercanciaSAT + Convert.ToInt32(row["Num_Doc"].ToString());
                    // Goods link to foreign-trade rows, so their links take that table's folio.
                    row["OperacionIdSAT"]   = this.IdComercioExteriorSAT          + Convert.ToInt32(row["OperacionIdSAT"].ToString());
                }

                foreach (DataRow row in this.BooksList.Find(x => x.BookName == "MercanciaDescripcionEspecificaSAT").DataContent.Rows)
                {
                    row["NUM_DOC"] = this.IdMercanciaDescripcionEspecificaSAT + Convert.ToInt32(row["NUM_DOC"].ToString());
                    // Uses the goods folio, because these rows were linked to the goods
                    // counter.
                    row["OperacionIdSAT"] = this.IdComercioExteriorMercanciaSAT + Convert.ToInt32(row["OperacionIdSAT"].ToString());
                }

                #endregion - Normalización de números finales/iniciales a insertar en tablas temporales -

                // Parent tables are written before their children. Each BulkIns is a separate
                // operation with no shared transaction, so a failure stops the remaining writes
                // and leaves the earlier tables written; the returned message is the only report.
                BulkIns(this.MaestraTableName, this.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent);
                BulkIns(this.ComprobanteTableName, this.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent);
                BulkIns(this.ComprobanteDETTableName, this.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent);
                BulkIns(this.ImpuestoTrasTableName, this.BooksList.Find(x => x.BookName == "Aud_ImpuestosTraslados").DataContent);
                BulkIns(this.ImpuestoRetTableName, this.BooksList.Find(x => x.BookName == "Aud_ImpuestosRetenciones").DataContent);

                BulkIns(this.PagoTableName, this.BooksList.Find(x => x.BookName == "ComplementosPagosPago").DataContent);
                BulkIns(this.PagoDoctoTableName, this.BooksList.Find(x => x.BookName == "ComplementosPagosDoctoRelacionado").DataContent);
                BulkIns(this.PagoImpuestoTableName, this.BooksList.Find(x => x.BookName == "ComplementosPagosImpuestos").DataContent);
                BulkIns(this.PagoTrasTableName, this.BooksList.Find(x => x.BookName == "ComplementosPagosTraslado").DataContent);
                BulkIns(this.PagoRetTableName, this.BooksList.Find(x => x.BookName == "ComplementosPagosRetencion").DataContent);

                BulkIns(this.ReciboTableName, this.BooksList.Find(x => x.BookName == "gRecibosSAT").DataContent);

                BulkIns(this.ComercioExteriorSATTableName, this.BooksList.Find(x => x.BookName == "ComercioExteriorSAT").DataContent);
                BulkIns(this.ComercioExteriorMercanciaSATTableName, this.BooksList.Find(x => x.BookName == "ComercioExteriorMercanciaSAT").DataContent);
                BulkIns(this.MercanciaDescripcionEspecificaSATTableName, this.BooksList.Find(x => x.BookName == "MercanciaDescripcionEspecificaSAT").DataContent);

                return string.Empty;
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        /// <summary>
        /// Writes every row of dt to tableName over a new connection from the connection string.
        /// Columns are mapped by position because no mappings are set. Nothing is caught here, and
        /// a null dt throws when its Rows are read.
        /// </summary>
        public void BulkIns(string tableName, DataTable dt)
        {
            using (SqlBulkCopy sqlBulkCP = new SqlBulkCopy(GLOBAL.CONFIG.CONN_STRING_BOOK))
            {
                sqlBulkCP.DestinationTableName = tableName;
                // A BatchSize equal to the row count sends all rows as one batch. With zero rows
                // it is 0, which SqlBulkCopy also treats as a single batch.
                sqlBulkCP.BatchSize = dt.Rows.Count;
                // The bulk-copy timeout is given in seconds.
                sqlBulkCP.BulkCopyTimeout = 9999;

                sqlBulkCP.WriteToServer(dt);
                sqlBulkCP.Close();
            }
        }

        /// <summary>
        /// Marks the listed CFDIs of a session as imported or not imported and appends an
        /// |Importado: note to their URL.
        /// </summary>
        public bool SetCFDIStatusByUUIDs(int SessionId, string UUIDs, bool Status, string Mssg)
        {
            try
            {
                // A null, empty or all-blank list returns true without running a query.
                if(string.IsNullOrEmpty(UUIDs)) return true;

                // Accepts both plain and already quoted items. For example, a1, 'b2' becomes
                // 'a1','b2'.
                string UUIDList = QuoteUUIDList(UUIDs);
                if (string.IsNullOrEmpty(UUIDList)) return true;

                string filter = string.Format(" and UUID in ({0})", UUIDList);

                // An empty message records OK. Otherwise the prefixed note is cut to 100
                // characters with the suffix.
                if(string.IsNullOrEmpty(Mssg))
                    Mssg = "|Importado:OK";
                else
                    Mssg = Funciones.StringLimit("|Importado:" + Mssg, 100, "...");

                string update = string.Empty;

                update += string.Format("BEGIN TRY {0}", "\n");
                update += string.Format("  BEGIN TRANSACTION {0}", "\n");
                // URL is appended to, so the Descargado note written by SetCFDIStatus stays at the
                // front; under default SQL Server settings a NULL URL stays NULL after
                // concatenation. Imported is set to 1 or 0 from Status.
                update += string.Format("    update {1} set Imported={5}, URL = URL + '{4}' where SessionId = {2} {3} {0}",
                    "\n",
                    CLS_SATProcess_DAL.CFDITableName,
                    SessionId,
                    filter,
                    EscapeSqlText(Mssg), Status == true ? 1 : 0);
                update += string.Format("  COMMIT TRANSACTION {0}", "\n");
                update += string.Format("END TRY {0}", "\n");
                update += string.Format("BEGIN CATCH {0}", "\n");
                update += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                update += string.Format("END CATCH {0}", "\n");

                // True when the reported affected count is nonzero, so UUIDs that match no row of
                // the session give false.
                return Convert.ToBoolean(SqlHelper.ExecuteNonQuery(update, GLOBAL.CONFIG.CONN_STRING_BOOK));
            }
            catch (Exception ex)
            {
                string Error = string.Format("SetCFDIStatusByUUIDs: {0}", ex.Message);
                System.Console.WriteLine(Error);

                return false;
            }
        }

        /// <summary>
        /// Returns up to Top CFDIs of one type in a session that are downloaded, not flagged as
        /// imported, and have no Importado: note in URL. Rows already noted by SetCFDIStatusByUUIDs
        /// are therefore left out even when Imported=0. Top 0 returns no rows, and any error
        /// returns null.
        /// </summary>
        public DataTable GetDownloadedCFDIs( int SessionId, int CFDIType, int Top)
        {
            try
            {
                string filter = string.Empty;

                // Rows with a NULL URL fail the NOT LIKE test in SQL and are not returned.
                string query = string.Format("select top {3} UUID, Cancelled, DateCancellation from {0} where SessionId = {1} and CFDIType = {2} and Downloaded = 1 and Imported=0 and URL not like '%Importado:%';", 
                    CFDITableName, SessionId, CFDIType, Top);
                return SqlHelper.ExecuteDatatable(query, GLOBAL.CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception) { return null; }
        }

        /// <summary>
        /// Looks up one UUID among a session's downloaded CFDIs, whatever its import state. Errors
        /// are rethrown with a prefix.
        /// </summary>
        public DataTable GetDownloadedCFDIsByUUID(int SessionId, int CFDIType, string UUID)
        {
            try
            {
                string filter = string.Empty;

                string query = string.Format("select UUID from {0} where SessionId = {1} and CFDIType = {2} and Downloaded = 1 and UUID='{3}';",
                    CFDITableName, SessionId, CFDIType, EscapeSqlText(UUID));
                return SqlHelper.ExecuteDatatable(query, GLOBAL.CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception ex) { throw new Exception(string.Format("GetFoundedCFDIs: {0}", ex.Message)); }
        }

        /// <summary>
        /// Lists the UUIDs already stored as headers within a billing-date range, limited either to
        /// received CFDIs (OrigenSAT = 'Proveedores') or to all others.
        /// </summary>
        public System.Data.DataTable GetCFDIsInserted( System.DateTime fhaini, System.DateTime fhafin, bool IsReceived)
        {
            try
            {
                eBookDA.CLS_MAESTRA maestra = new eBookDA.CLS_MAESTRA();
                String tableName = String.Empty;

                // The header table name is resolved through CLS_MAESTRA here, while ExistgMaestra
                // and the methods after it query gMaestraSAT by name.
                tableName = maestra.GetHeaderTableName("gMaestraSAT");

                // dateadd(dd, datediff(dd, 0, x), 0) truncates both sides to midnight, so the
                // range is compared by whole days and includes both ends; an invoice at 23:59 on
                // the last day is counted. NUM_DOC > 0 leaves out headers numbered 0 or below.
                String sql = "select UUIDSAT from {0} where dateadd(dd, datediff(dd, 0, FechaFacturacionSAT), 0) >= dateadd(dd, datediff(dd, 0, '{1}'), 0) " +
                    "AND dateadd(dd, datediff(dd, 0, FechaFacturacionSAT), 0) <= dateadd(dd, datediff(dd, 0, '{2}'), 0) " +
                    "AND NUM_DOC > 0 AND OrigenSAT {3} 'Proveedores' ;";
                sql = String.Format(sql,
                    tableName,
                    fhaini.ToString("yyyy-MM-ddTHH:mm:ss"),
                    fhafin.ToString("yyyy-MM-ddTHH:mm:ss"),
                    IsReceived == true ? "=" : "<>");

                System.Data.DataTable table = SqlHelper.ExecuteDatatable(sql, GLOBAL.CONFIG.CONN_STRING_BOOK);

                return table;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetCFDIsInserted: {0}", ex.Message));
            }
        }

        /// <summary>
        /// True if any header row has exactly this UUID.
        /// </summary>
        public bool ExistgMaestra(string UUID)
        {
            try
            {
                string query = string.Format("select UUIDSAT from gMaestraSAT where UUIDSAT='{0}';", EscapeSqlText(UUID));
                System.Data.DataTable table = SqlHelper.ExecuteDatatable(query, GLOBAL.CONFIG.CONN_STRING_BOOK);

                // A null result table is treated as an error and rethrown with a prefix, so the
                // method never returns false for a failed query.
                if (table == null) throw new Exception("Error en la consulta");

                return table.Rows.Count > 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetCFDIsInserted: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns the NUM_DOC of the first matching header, or 0 when there is no match or the
        /// value is null. Query errors are rethrown.
        /// </summary>
        public int GetIdMaestra(string UUID)
        {
            try
            {
                string query = string.Format("select NUM_DOC from gMaestraSAT where UUIDSAT='{0}';", EscapeSqlText(UUID));
                System.Data.DataTable table = SqlHelper.ExecuteDatatable(query, GLOBAL.CONFIG.CONN_STRING_BOOK);

                if (table == null) return 0;
                if (table.Rows.Count == 0) return 0;
                if (table.Rows[0]["NUM_DOC"] == DBNull.Value) return 0;

                return Convert.ToInt32(table.Rows[0]["NUM_DOC"].ToString());
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetIdMaestra: {0}", ex.Message));
            }
        }

        /// <summary>
        /// True only when a matching row exists and its XML is neither null nor empty. Only the
        /// first matching row is checked.
        /// </summary>
        public static bool ExistXMLgMaestraSAT(string UUID)
        {
            try
            {
                string query = string.Format("select XMLSAT from gMaestraSAT where UUIDSAT='{0}';", EscapeSqlText(UUID));
                System.Data.DataTable table = SqlHelper.ExecuteDatatable(query, GLOBAL.CONFIG.CONN_STRING_BOOK);

                if (table == null) return false;
                if (table.Rows.Count == 0) return false;
                if (table.Rows[0]["XMLSAT"] == DBNull.Value) return false;
                if (string.IsNullOrEmpty(table.Rows[0]["XMLSAT"].ToString())) return false;

                return true;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExistXMLgMaestraSAT: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Marks headers as cancelled in one transaction. Each entry is a string array: element 0
        /// is the UUID, and element 1 is the cancellation date text, blank when unknown.
        /// </summary>
        public static bool SetStatusByUUIDs(List<string[]> UUIDs, string Mssg)
        {
            try
            {
                // UUIDs must not be null. An empty list returns true without running a query.
                if(UUIDs.Count == 0) return true;
                
                string update = string.Empty;

                update += string.Format("BEGIN TRY {0}", "\n");
                update += string.Format("  BEGIN TRANSACTION {0}", "\n");
                foreach (string[] row in UUIDs)
                {
                    // Element 1 must not be null. A blank value leaves FechaCancelacionSAT
                    // untouched. Otherwise the date is parsed in C# with the current culture, and
                    // an unparsable value throws before any SQL runs, so the method returns false.
                    string FCancelacion = string.IsNullOrEmpty(row[1].ToString().Trim()) ?
                        "" :
                        string.Format(", FechaCancelacionSAT = '{0}'", Convert.ToDateTime(row[1].ToString().Trim()).ToString("yyyy-MM-dd H:mm:ss"));

                    // LIKE 'uuid%' matches by prefix, so one entry can update every header whose
                    // UUIDSAT starts with it. FechaCambioEstatusSAT is set only the first time;
                    // the CASE keeps an existing value.
                    update += string.Format("    UPDATE GMAESTRASAT SET CANCELADOSAT=1, INFORMACIONSAT='{2}', FECHACAMBIOESTATUSSAT=CASE WHEN FECHACAMBIOESTATUSSAT IS NULL THEN '{1}' ELSE FECHACAMBIOESTATUSSAT END{3} WHERE UUIDSAT LIKE '{0}%';\n",
                        EscapeSqlText(row[0]),
                        System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"),
                        EscapeSqlText(Mssg),
                        FCancelacion);
                }
                update += string.Format("  COMMIT TRANSACTION {0}", "\n");
                update += string.Format("END TRY {0}", "\n");
                update += string.Format("BEGIN CATCH {0}", "\n");
                update += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                update += string.Format("END CATCH {0}", "\n");

                // All statements share one transaction, so a failure in any of them rolls back
                // every update in the list.
                return Convert.ToBoolean(SqlHelper.ExecuteNonQuery(update, GLOBAL.CONFIG.CONN_STRING_BOOK, 900));
            }
            catch (Exception ex)
            {
                string Error = string.Format("SetCFDIStatusByUUIDs: {0}", ex.Message);
                System.Console.WriteLine(Error);

                return false;
            }
        }

        /// <summary>
        /// Runs the same cancellation update from a table with UUID and FechaCancelacion columns.
        /// The information text is fixed as Cancelado, and the cancellation date is required.
        /// </summary>
        public static bool SetStatusByUUID(DataTable dt)
        {
            try
            {
                if (dt.Rows.Count == 0) return true;

                string update = string.Empty;

                update += string.Format("BEGIN TRY {0}", "\n");
                update += string.Format("  BEGIN TRANSACTION {0}", "\n");
                // A DBNull FechaCancelacion makes Convert.ToDateTime throw, so the whole call
                // returns false and nothing is sent.
                foreach (DataRow row in dt.Rows)
                    update += string.Format("    update {0} set CanceladoSAT=1, InformacionSAT='Cancelado', FechaCancelacionSAT='{2}', FechaCambioEstatusSAT = case when FechaCambioEstatusSAT is null then '{3}' else FechaCambioEstatusSAT end where UUIDSAT like '{1}%'; \n",
                        "gMaestraSAT",
                        EscapeSqlText(row["UUID"].ToString()),
                        System.Convert.ToDateTime(row["FechaCancelacion"]).ToString("yyyy-MM-dd H:mm:ss"),
                        System.DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"));

                update += string.Format("  COMMIT TRANSACTION {0}", "\n");
                update += string.Format("END TRY {0}", "\n");
                update += string.Format("BEGIN CATCH {0}", "\n");
                update += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                update += string.Format("END CATCH {0}", "\n");

                return Convert.ToBoolean(SqlHelper.ExecuteNonQuery(update, GLOBAL.CONFIG.CONN_STRING_BOOK));
            }
            catch (Exception ex)
            {
                string Error = string.Format("SetStatusByUUID: {0}", ex.Message);
                System.Console.WriteLine(Error);

                return false;
            }
        }

        /// <summary>
        /// Función que devuelve los UUIDs separados por coma para la instrucción SQL
        /// </summary>
        /// <param name="ls"></param>
        /// <returns></returns>
        private static string GetUUIDsAsString(List<string> ls)
        {
            // Quotes and escapes each UUID and joins them with commas. Each step puts a comma in
            // front, and Substring then drops the first one. Example: a and b build ,'a','b' and
            // return 'a','b'.
            string response = string.Empty;
            
            if (ls.Count == 0) return string.Empty;

            foreach (string UUID in ls)
                response = string.Format("{0},'{1}'", response, EscapeSqlText(UUID));

            return response.Substring(1, response.Length - 1);
        }

        /// <summary>
        /// Separa una lista de UUIDs delimitada por comas y la devuelve entrecomillada para la instrucción SQL
        /// </summary>
        /// <param name="UUIDs"></param>
        /// <returns></returns>
        private static string QuoteUUIDList(string UUIDs)
        {
            // Splits on commas, trims each item, removes one pair of surrounding quotes and undoes
            // doubled quotes so quoted input is not quoted twice, then drops blanks. Example:
            // 'x''y' , z , gives x'y and z, returned as 'x''y','z'. A null UUIDs throws.
            List<string> ls = new List<string>();

            foreach (string item in UUIDs.Split(','))
            {
                string value = item.Trim();
                if (value.Length >= 2 && value.StartsWith("'") && value.EndsWith("'"))
                    value = value.Substring(1, value.Length - 2).Replace("''", "'");
                if (value.Length > 0)
                    ls.Add(value);
            }

            return GetUUIDsAsString(ls);
        }

       
        /// <summary>
        /// Sets one of the two import flags and clears Comments in the same update. Errors are only
        /// printed, and the scalar result is ignored, so the caller gets no status.
        /// </summary>
        public static void SetStatusImport(int CFDIType, int ProcessId, bool estatus)
        {
            try
            {
                string update = string.Empty;

                update += string.Format("BEGIN TRY {0}", "\n");
                update += string.Format("  BEGIN TRANSACTION {0}", "\n");
                // CFDI type 0 selects ImportFinished and any other type selects ImportFinished2.
                update += string.Format("    update {0} set {1} = {2}, Comments=''", 
                    ProcessTableName, 
                    (CFDIType==0 ? "ImportFinished" : "ImportFinished2"),
                    (estatus ? 1 : 0));
                update += string.Format("    where ProcessId = {0};", ProcessId);
                update += string.Format("  COMMIT TRANSACTION {0}", "\n");
                update += string.Format("END TRY {0}", "\n");
                update += string.Format("BEGIN CATCH {0}", "\n");
                update += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                update += string.Format("END CATCH {0}", "\n");

                SqlHelper.ExecuteScalar(update, GLOBAL.CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception ex)
            {
                string Error = string.Format("SetStatusImport: {0}", ex.Message);
                System.Console.WriteLine(Error);
            }
        }
        #endregion - Funciones que Cargan la Información en los DataTable -

        #endregion - Funciones para la importación de Libros -

        #endregion - Funciones Propias de Importación Books del SAT -
    }
}
