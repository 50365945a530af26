/*
 * Reads and writes scheduled-document records in the header table of the "SchedulingDocument"
 * book, either as CLS_SchedulingDocument_Info objects or as DataTables for display. The
 * constructor resolves the connection string and the header table name once; the query methods
 * then check that name before building their SQL. Reads map rows to entities through
 * GetEntityObject(DataRow). Inserts and full updates go through the book layer's InsertinBook and
 * UpdateinBook, while single-column updates, deletes and lookups run raw SQL through SqlHelper.
 * Rows whose NUM_DOC is zero or negative are excluded by every read filter, and LogicallyDelete
 * relies on that.
 */
using Minetra = LORVAVEX.MINETRA.CoreFoundation;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Security.Cryptography;
using System.Text;

namespace SATProcessCore.DataLayer.DownloadCenter
{
    /// <summary>
    /// Data access for one book. An instance holds its connection string and the resolved header
    /// table name, so each call reads them as they were when the object was built, unless the
    /// public ConnectionString setter is used later.
    /// </summary>
    public class CLS_SchedulingDocument_DAL
    {
        /// <summary>
        /// Book-metadata helper built in the constructor with the same connection string. It is
        /// used only there, to look up the physical header table name.
        /// </summary>
        private Minetra.eBOOK.DataLayer.CLS_MAESTRA MasterDAL;
        public string ConnectionString { get; set; }

        /// <summary>
        /// Book name passed both to the header-table lookup and to InsertinBook/UpdateinBook, so
        /// inserts and raw queries target the same book.
        /// </summary>
        public const string BookName = "SchedulingDocument";

        /// <summary>
        /// Physical table name spliced directly into every SQL string below. A blank value means
        /// the book lookup found nothing, and the query methods throw before running any SQL.
        /// </summary>
        private string HeaderTableName = string.Empty;

        /// <summary>
        /// The optional argument lets callers target another database. A null, empty or omitted
        /// value falls back to the system-wide configured connection.
        /// </summary>
        public CLS_SchedulingDocument_DAL(string ConnectionString = "")
        {
            if (!string.IsNullOrEmpty(ConnectionString))
            {
                this.ConnectionString = ConnectionString;
            }
            else
            {
                this.ConnectionString = CONFIG.SystemConnectionString;
            }

            // MasterDAL must get the resolved connection string before the lookup below runs, so
            // the table name comes from the same database the queries will use.
            MasterDAL = new Minetra.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = this.ConnectionString };
            // The name is resolved once per instance. If the book is missing, construction still
            // succeeds, and the failure surfaces later as the "No se encontro el book" exception
            // from the first method that guards on it.
            HeaderTableName = MasterDAL.GetHeaderTableName(BookName);
        }

        /// <summary>
        /// Makes a value fit inside a single-quoted SQL literal by doubling each apostrophe, so
        /// "it's" becomes "it''s". A null input returns null because of the ?. operator.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value?.Replace("'", "''");
        }

        #region <-- Get Methods -->

        /// <summary>
        /// Returns a list of <see cref="CLS_SchedulingDocument_Info"/>
        /// </summary>
        /// <returns>List of <see cref="CLS_SchedulingDocument_Info"/></returns>
        public List<CLS_SchedulingDocument_Info> GetEntityObjects()
        {
            List<CLS_SchedulingDocument_Info> ListSchedulingDocumentInfo = new List<CLS_SchedulingDocument_Info>();
            try
            {
                // Guard repeated across the query methods: a missing header table is reported as
                // an exception, which the catch below rewraps with this method's name.
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingDocument");
                }

                // NUM_DOC > 0 drops rows that LogicallyDelete has negated, so soft-deleted
                // documents never come back from this list.
                string sqlConsult = $@"SELECT * FROM {HeaderTableName} WHERE NUM_DOC > 0;";
              
                var Response = SqlHelper.ExecuteDatatable(sqlConsult, ConnectionString);
                // Both a null table and an empty one produce an empty list rather than null, so
                // callers can iterate the result without checking.
                if (Response != null && Response.Rows.Count > 0)
                {
                    foreach (DataRow row in Response.Rows)
                    {
                        // Each row is mapped by GetEntityObject(DataRow). A mapping failure there
                        // is already prefixed, so the final message reads "GetEntityObjects:
                        // GetEntityObject: ...".
                        ListSchedulingDocumentInfo.Add(GetEntityObject(row));
                    }
                }

                return ListSchedulingDocumentInfo;
            }
            catch (Exception Ex)
            {
                // Every method wraps failures the same way: a new Exception whose message carries
                // the method name, with the original kept as InnerException for the stack trace.
                throw new Exception("GetEntityObjects: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Returns an <see cref="CLS_SchedulingDocument_Info"/>
        /// </summary>
        /// <param name="Id">documentId</param>
        /// <returns><see cref="CLS_SchedulingDocument_Info"/> or null</returns>
        public CLS_SchedulingDocument_Info GetEntityObject(int Id)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingDocument");
                }

                // Id is an int, so it is interpolated as a number with no quoting. Because of the
                // NUM_DOC > 0 filter, a negative or zero Id matches no row and the method returns
                // null.
                string sqlConsult = $@"SELECT * FROM {HeaderTableName} WHERE NUM_DOC > 0 AND NUM_DOC = {Id};";

                var table = SqlHelper.ExecuteDatatable(sqlConsult, ConnectionString);

                // A found row is converted through the DataRow overload. When no row matches, the
                // method returns null rather than throwing.
                if (table.Rows.Count > 0)
                {
                    return GetEntityObject(table.Rows[0]);
                }

                return null;
            }
            catch (Exception Ex)
            {
                throw new Exception("GetEntityObject: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Looks up the document that points back at documentId, not the document with that id. It
        /// matches the row whose RescheduledDocumentId column equals the argument, and returns null
        /// if there is none.
        /// </summary>
        public CLS_SchedulingDocument_Info GetRescheduledDocumentByScheduledDocumentID(int documentId)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingDocument");
                }

                // nameof produces the literal column name RescheduledDocumentId, so renaming the
                // entity property also changes the column this query asks for.
                string sqlConsult = $@"SELECT * FROM {HeaderTableName} WHERE NUM_DOC > 0 AND {nameof(CLS_SchedulingDocument_Info.RescheduledDocumentId)} = {documentId};";

                var table = SqlHelper.ExecuteDatatable(sqlConsult, ConnectionString);

                // Without an ORDER BY, if several rows reference the same documentId, which one
                // comes first is left to the database.
                return table.Rows.Count > 0 ? GetEntityObject(table.Rows[0]) : null;
            }
            catch (Exception Ex)
            {
                throw new Exception("GetRescheduledDocumentByScheduledDocumentID: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Returns an <see cref="CLS_SchedulingDocument_Info"/>
        /// </summary>
        /// <param name="DocumentKey">Document key</param>
        /// <param name="ExecutionDate">Obtener la programacion del dia indicado</param>
        /// <returns><see cref="CLS_SchedulingDocument_Info"/> or null</returns>
        public CLS_SchedulingDocument_Info GetEntityObject(string DocumentKey, DateTime ExecutionDate)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingDocument");
                }

                // Both sides are cut to DATE, so any time of day on ExecutionDate's calendar day
                // matches. TOP 1 with ORDER BY ExecutionDate DESC returns the latest run that day.
                // For example, runs at 08:00 and 17:00 for the same key yield the 17:00 row.
                string sqlConsult = $@"SELECT TOP 1 * FROM {HeaderTableName} WHERE NUM_DOC > 0 AND " +
                    $" DocumentKey = '{EscapeSql(DocumentKey)}' AND CONVERT(DATE, ExecutionDate) = CONVERT(DATE, '{ExecutionDate.ToString("yyyy-MM-dd")}') ORDER BY ExecutionDate DESC;";

                var table = SqlHelper.ExecuteDatatable(sqlConsult, ConnectionString);

                if (table.Rows.Count > 0)
                {
                    return GetEntityObject(table.Rows[0]);
                }

                return null;
            }
            catch (Exception Ex)
            {
                throw new Exception("GetEntityObject: " + Ex.Message, Ex);
            }
        }
        #endregion

        #region <-- Update Methods -->

        /// <summary>
        /// Returns the number of updated records
        /// </summary>
        /// <param name="Id">documentId</param>
        /// <param name="Status">CLS_SchedulingDocument_Info Status</param>
        /// <returns>Number of updated records</returns>
        public Int32 UpdateStatus(Int32 Id, eStatus Status)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingDocument");
                }

                // The enum is written as its underlying integer, which matches the integer that
                // GetEntityObject casts back to eStatus on read.
                string sqlConsult = $@"UPDATE {HeaderTableName} SET Status = {Convert.ToInt32(Status)} WHERE NUM_DOC > 0 AND NUM_DOC = {Id};";

                // Only live rows (NUM_DOC > 0) can be updated. Passing the id of a soft-deleted
                // document therefore affects nothing.
                return SqlHelper.ExecuteNonQuery(sqlConsult, ConnectionString);
            }
            catch (Exception Ex)
            {
                throw new Exception("UpdateStatus: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Returns the number of updated records
        /// </summary>
        /// <param name="Id">documentId</param>
        /// <param name="NewInformation">New information</param>
        /// <returns>Number of updated records</returns>
        public Int32 UpdateInformationById(Int32 Id, string NewInformation)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingDocument");
                }

                // Replaces the Information column only; the other columns stay as they are.
                // EscapeSql keeps apostrophes in the new text from ending the SQL literal.
                string sqlConsult = $@"UPDATE {HeaderTableName} SET Information = '{EscapeSql(NewInformation)}' WHERE NUM_DOC > 0 AND NUM_DOC = {Id};";

                return SqlHelper.ExecuteNonQuery(sqlConsult, ConnectionString);
            }
            catch (Exception Ex)
            {
                throw new Exception("UpdateInformationById: " + Ex.Message, Ex);
            }
        }
        #endregion

        #region <-- Custom Date Range Methods -->

        /// <summary>
        /// Returns a document scheduled in date range
        /// </summary>
        /// <param name="StartDate">Start date</param>
        /// <param name="EndDate">End date</param>
        /// <returns>DataTable</returns>
        public DataTable GetDocumentSchedulingByDateRange(DateTime StartDate, DateTime EndDate)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingDocument");
                }

                // Returns only status 0 rows whose ExecutionDate falls on any day from StartDate
                // to EndDate inclusive. Because both bounds are cut to DATE, an execution at 23:00
                // on EndDate's day is still included.
                string sqlConsult = $@"SELECT * FROM {HeaderTableName} WHERE NUM_DOC > 0 AND Status = 0 AND " +
                    $" CONVERT(DATE, ExecutionDate) >=  CONVERT(DATE, '{StartDate.ToString("yyyy-MM-dd")}') AND " +
                    $" CONVERT(DATE, ExecutionDate) <=  CONVERT(DATE, '{EndDate.ToString("yyyy-MM-dd")}');";

                // Returns the raw DataTable of header columns; unlike the list methods, no entity
                // mapping is done.
                return SqlHelper.ExecuteDatatable(sqlConsult, ConnectionString);
            }
            catch (Exception Ex)
            {
                throw new Exception("GetDocumentSchedulingByCurrentDate: " + Ex.Message, Ex);
            }
        }
        #endregion

        #region <-- Custom Date Range with Pagination Methods -->

        /// <summary>
        /// Returns a documents scheduled in date range
        /// </summary>
        /// <param name="StartDate">Start date</param>
        /// <param name="EndDate">End date</param>
        /// <returns>DataTable</returns>
        public DataTable GetDocumentsScheduling(DateTime StartDate, DateTime EndDate)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingDocument");
                }

                // The SELECT below is shared, fragment for fragment, by the other joined DataTable
                // methods that follow. Only the WHERE clause differs between them, so a change to
                // the column list or joins must be repeated in each copy.
                StringBuilder sqlConsult = new StringBuilder();

                sqlConsult.Append("SELECT SD.*, DT.[Name], TF.FechaInicial, TF.FechaFinal,");
                // The fragments are appended with no separators, so the leading spaces inside each
                // WHEN string are what keep the keywords apart in the final SQL.
                sqlConsult.Append("CASE");
                sqlConsult.Append("  WHEN SD.[ExecutionType]  = 0 THEN 'Única'");
                sqlConsult.Append("  ELSE 'Recurrente'");
                sqlConsult.Append("END AS [ExecutionTypeTxt],");
                sqlConsult.Append("CASE");
                // Turns the numeric status into a display label. Codes 0 to 5 each get their own
                // text, and any other value falls into ELSE and shows the same text as code 3.
                sqlConsult.Append("  WHEN SD.[STATUS]  = 0 THEN 'Por iniciar'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 1 THEN 'En proceso'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 2 THEN 'Finalizado'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 3 THEN 'Error'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 4 THEN 'Reintentar'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 5 THEN 'Reagendado'");
                sqlConsult.Append("  ELSE 'Error'");
                // EndDate comes from the aggregated companies subquery, but it is exposed only
                // when the document's status equals eStatus.FINISHED. For any other status the
                // column is null, while StartDate is always shown.
                sqlConsult.Append($"END AS [StatusTxt], SC.StartDate, CASE WHEN SD.[Status] = {Convert.ToInt32(eStatus.FINISHED)} THEN SC.EndDate " +
                    "ELSE null END AS [EndDate] ");
                sqlConsult.Append($"FROM {HeaderTableName} SD ");
                // The INNER JOIN drops scheduled documents whose DocumentKey has no DocumentType
                // row. Name is taken from that type row.
                sqlConsult.Append("INNER JOIN DocumentType DT ON DT.DocumentKey = SD.DocumentKey ");
                // The LEFT JOIN keeps documents with no template-fields row, leaving FechaInicial
                // and FechaFinal null. A document with several matching template rows comes out
                // once per row.
                sqlConsult.Append("LEFT JOIN DownloadCenterTemplateFields TF ON TF.IdDocumentoProgramado = SD.NUM_DOC ");
                // Collapses all company rows of a document into one, with the earliest StartDate
                // and latest EndDate. The INNER JOIN means a document with no SchedulingCompanies
                // rows is excluded entirely.
                sqlConsult.Append("INNER JOIN (SELECT SchedulingDocumentId, MIN(StartDate) AS StartDate, MAX(EndDate) AS EndDate " +
                    "FROM SchedulingCompanies GROUP BY SchedulingDocumentId) SC ON SC.SchedulingDocumentId = SD.NUM_DOC ");
                // The day-level range applies to the header's ExecutionDate, inclusive at both
                // ends, and results are sorted oldest first.
                sqlConsult.Append($"WHERE SD.NUM_DOC > 0 AND CONVERT(DATE, SD.ExecutionDate) >=  CONVERT(DATE, '{StartDate.ToString("yyyy-MM-dd")}') AND " +
                    $"CONVERT(DATE, SD.ExecutionDate) <=  CONVERT(DATE, '{EndDate.ToString("yyyy-MM-dd")}') ORDER BY SD.ExecutionDate;");

                return SqlHelper.ExecuteDatatable(sqlConsult.ToString(), ConnectionString);
            }
            catch (Exception Ex)
            {
                throw new Exception("GetDocumentsScheduling: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Returns a documents scheduled in date range
        /// </summary>
        /// <param name="StartDate">Start date</param>
        /// <param name="EndDate">End date</param>
        /// <param name="DocumentTypeName">DocumentTypeName</param>
        /// <returns>DataTable</returns>
        public DataTable GetDocumentsSchedulingByDatesAndDocumentType(DateTime StartDate, DateTime EndDate, string DocumentTypeName)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingDocument");
                }

                StringBuilder sqlConsult = new StringBuilder();

                sqlConsult.Append("SELECT SD.*, DT.[Name], TF.FechaInicial, TF.FechaFinal,");
                sqlConsult.Append("CASE");
                sqlConsult.Append("  WHEN SD.[ExecutionType]  = 0 THEN 'Única'");
                sqlConsult.Append("  ELSE 'Recurrente'");
                sqlConsult.Append("END AS [ExecutionTypeTxt],");
                sqlConsult.Append("CASE");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 0 THEN 'Por iniciar'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 1 THEN 'En proceso'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 2 THEN 'Finalizado'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 3 THEN 'Error'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 4 THEN 'Reintentar'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 5 THEN 'Reagendado'");
                sqlConsult.Append("  ELSE 'Error'");
                sqlConsult.Append($"END AS [StatusTxt], SC.StartDate, CASE WHEN SD.[Status] = {Convert.ToInt32(eStatus.FINISHED)} THEN SC.EndDate " +
                    "ELSE null END AS [EndDate] ");
                sqlConsult.Append($"FROM {HeaderTableName} SD ");
                sqlConsult.Append("INNER JOIN DocumentType DT ON DT.DocumentKey = SD.DocumentKey ");
                sqlConsult.Append("LEFT JOIN DownloadCenterTemplateFields TF ON TF.IdDocumentoProgramado = SD.NUM_DOC ");
                sqlConsult.Append("INNER JOIN (SELECT SchedulingDocumentId, MIN(StartDate) AS StartDate, MAX(EndDate) AS EndDate " +
                    "FROM SchedulingCompanies GROUP BY SchedulingDocumentId) SC ON SC.SchedulingDocumentId = SD.NUM_DOC ");
                // Same range filter as GetDocumentsScheduling, narrowed to the document type whose
                // display Name matches exactly. The name is escaped before it is embedded.
                sqlConsult.Append($"WHERE SD.NUM_DOC > 0 AND DT.[Name] = '{EscapeSql(DocumentTypeName)}' AND CONVERT(DATE, SD.ExecutionDate) >=  CONVERT(DATE, '{StartDate.ToString("yyyy-MM-dd")}') AND " +
                    $"CONVERT(DATE, SD.ExecutionDate) <=  CONVERT(DATE, '{EndDate.ToString("yyyy-MM-dd")}') ORDER BY SD.ExecutionDate;");

                return SqlHelper.ExecuteDatatable(sqlConsult.ToString(), ConnectionString);
            }
            catch (Exception Ex)
            {
                throw new Exception("GetDocumentsSchedulingByDatesAndDocumentType: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Returns a documents scheduled in date range
        /// </summary>
        /// <param name="StartDate">Start date</param>
        /// <param name="EndDate">End date</param>
        /// <param name="DocumentTypeName">DocumentTypeName</param>
        /// <param name="Company">Company</param>
        /// <returns>DataTable</returns>
        public DataTable GetDocumentsSchedulingByDates(DateTime StartDate, DateTime EndDate, string DocumentTypeName, string Company)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingDocument");
                }

                StringBuilder sqlConsult = new StringBuilder();

                sqlConsult.Append("SELECT SD.*, DT.[Name], TF.FechaInicial, TF.FechaFinal,");
                sqlConsult.Append("CASE");
                sqlConsult.Append("  WHEN SD.[ExecutionType]  = 0 THEN 'Única'");
                sqlConsult.Append("  ELSE 'Recurrente'");
                sqlConsult.Append("END AS [ExecutionTypeTxt],");
                sqlConsult.Append("CASE");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 0 THEN 'Por iniciar'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 1 THEN 'En proceso'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 2 THEN 'Finalizado'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 3 THEN 'Error'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 4 THEN 'Reintentar'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 5 THEN 'Reagendado'");
                sqlConsult.Append("  ELSE 'Error'");
                sqlConsult.Append($"END AS [StatusTxt], SC.StartDate, CASE WHEN SD.[Status] = {Convert.ToInt32(eStatus.FINISHED)} THEN SC.EndDate " +
                    "ELSE null END AS [EndDate] ");
                sqlConsult.Append($"FROM {HeaderTableName} SD ");
                sqlConsult.Append("INNER JOIN DocumentType DT ON DT.DocumentKey = SD.DocumentKey ");
                sqlConsult.Append("LEFT JOIN DownloadCenterTemplateFields TF ON TF.IdDocumentoProgramado = SD.NUM_DOC ");
                // The company filter sits inside the aggregate subquery. StartDate and EndDate are
                // therefore the earliest and latest dates of that company's rows only, and
                // documents with no row for that company drop out through the INNER JOIN.
                sqlConsult.Append($"INNER JOIN (SELECT SchedulingDocumentId, MIN(StartDate) AS StartDate, MAX(EndDate) AS EndDate " +
                    $"FROM SchedulingCompanies WHERE Company = '{EscapeSql(Company)}' GROUP BY SchedulingDocumentId) SC ON SC.SchedulingDocumentId = SD.NUM_DOC ");
                // Unlike the other range queries, this one filters on the template fields' dates
                // rather than ExecutionDate. A document matches when FechaInicial falls in the
                // range.
                sqlConsult.Append($"WHERE SD.NUM_DOC > 0 AND DT.[Name] = '{EscapeSql(DocumentTypeName)}' AND CONVERT(DATE, TF.fechaInicial) BETWEEN " +
                    $"CONVERT(DATE, '{StartDate.ToString("yyyy-MM-dd")}') AND CONVERT(DATE, '{EndDate.ToString("yyyy-MM-dd")}') ");
                // AND binds tighter than OR, so this second branch repeats the NUM_DOC and
                // type-name conditions and also admits documents whose FechaFinal falls in the
                // range. A document whose template has no dates is null on both columns and
                // matches neither branch.
                sqlConsult.Append($"OR SD.NUM_DOC > 0 AND DT.[Name] = '{EscapeSql(DocumentTypeName)}' AND CONVERT(DATE, TF.FechaFinal) BETWEEN " +
                    $"CONVERT(DATE, '{StartDate.ToString("yyyy-MM-dd")}') AND CONVERT(DATE, '{EndDate.ToString("yyyy-MM-dd")}') ORDER BY SD.ExecutionDate;");

                return SqlHelper.ExecuteDatatable(sqlConsult.ToString(), ConnectionString);
            }
            catch (Exception Ex)
            {
                throw new Exception("GetDocumentsSchedulingByDatesAndDocumentType: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Returns a document scheduled by Id
        /// </summary>
        /// <param name="documentId">Id del Documento programado</param>
        /// <returns>DataTable</returns>
        public DataTable GetDocumentsSchedulingById(int documentId)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingDocument");
                }

                StringBuilder sqlConsult = new StringBuilder();

                sqlConsult.Append("SELECT SD.*, DT.[Name], TF.FechaInicial, TF.FechaFinal,");
                sqlConsult.Append("CASE");
                sqlConsult.Append("  WHEN SD.[ExecutionType]  = 0 THEN 'Única'");
                sqlConsult.Append("  ELSE 'Recurrente'");
                sqlConsult.Append("END AS [ExecutionTypeTxt],");
                sqlConsult.Append("CASE");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 0 THEN 'Por iniciar'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 1 THEN 'En proceso'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 2 THEN 'Finalizado'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 3 THEN 'Error'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 4 THEN 'Reintentar'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 5 THEN 'Reagendado'");
                sqlConsult.Append("  ELSE 'Error'");
                sqlConsult.Append($"END AS [StatusTxt], SC.StartDate, CASE WHEN SD.[Status] = {Convert.ToInt32(eStatus.FINISHED)} THEN SC.EndDate " +
                    "ELSE null END AS [EndDate] ");
                sqlConsult.Append($"FROM {HeaderTableName} SD ");
                sqlConsult.Append("INNER JOIN DocumentType DT ON DT.DocumentKey = SD.DocumentKey ");
                sqlConsult.Append("LEFT JOIN DownloadCenterTemplateFields TF ON TF.IdDocumentoProgramado = SD.NUM_DOC ");
                sqlConsult.Append("INNER JOIN (SELECT SchedulingDocumentId, MIN(StartDate) AS StartDate, MAX(EndDate) AS EndDate " +
                    "FROM SchedulingCompanies GROUP BY SchedulingDocumentId) SC ON SC.SchedulingDocumentId = SD.NUM_DOC ");
                // Uses the same joined projection for a single id. A document lacking a type or
                // company row returns an empty table even when its header row exists.
                sqlConsult.Append($"WHERE SD.NUM_DOC > 0 AND SD.NUM_DOC = {documentId};");

                return SqlHelper.ExecuteDatatable(sqlConsult.ToString(), ConnectionString);
            }
            catch (Exception Ex)
            {
                throw new Exception("GetDocumentsSchedulingById: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Returns a documents scheduled by state
        /// </summary>
        /// <param name="Status">Status</param>
        /// <returns>DataTable</returns>
        public DataTable GetDocumentsSchedulingByStatus(eStatus Status)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingDocument");
                }

                StringBuilder sqlConsult = new StringBuilder();

                sqlConsult.Append("SELECT SD.*, DT.[Name], TF.FechaInicial, TF.FechaFinal,");
                sqlConsult.Append("CASE");
                sqlConsult.Append("  WHEN SD.[ExecutionType]  = 0 THEN 'Única'");
                sqlConsult.Append("  ELSE 'Recurrente'");
                sqlConsult.Append("END AS [ExecutionTypeTxt],");
                sqlConsult.Append("CASE");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 0 THEN 'Por iniciar'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 1 THEN 'En proceso'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 2 THEN 'Finalizado'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 3 THEN 'Error'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 4 THEN 'Reintentar'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 5 THEN 'Reagendado'");
                sqlConsult.Append("  ELSE 'Error'");
                sqlConsult.Append($"END AS [StatusTxt], SC.StartDate, CASE WHEN SD.[Status] = {Convert.ToInt32(eStatus.FINISHED)} THEN SC.EndDate " +
                    "ELSE null END AS [EndDate] ");
                sqlConsult.Append($"FROM {HeaderTableName} SD ");
                sqlConsult.Append("INNER JOIN DocumentType DT ON DT.DocumentKey = SD.DocumentKey ");
                sqlConsult.Append("LEFT JOIN DownloadCenterTemplateFields TF ON TF.IdDocumentoProgramado = SD.NUM_DOC ");
                sqlConsult.Append("INNER JOIN (SELECT SchedulingDocumentId, MIN(StartDate) AS StartDate, MAX(EndDate) AS EndDate " +
                    "FROM SchedulingCompanies GROUP BY SchedulingDocumentId) SC ON SC.SchedulingDocumentId = SD.NUM_DOC ");
                // The status is compared as its integer value, so any eStatus member can be
                // queried. The ordering by ExecutionDate matches the range queries.
                sqlConsult.Append($"WHERE SD.NUM_DOC > 0 AND SD.Status = {Convert.ToInt32(Status)} ORDER BY SD.ExecutionDate;");

                return SqlHelper.ExecuteDatatable(sqlConsult.ToString(), ConnectionString);
            }
            catch (Exception Ex)
            {
                throw new Exception("GetDocumentsSchedulingByStatus: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Returns documents scheduled up to yesterday that have not started
        /// </summary>
        /// <returns>DataTable</returns>
        public DataTable GetNotExecutedDocumentsScheduling()
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingDocument");
                }

                StringBuilder sqlConsult = new StringBuilder();
                // Builds the cutoff as yesterday at 23:59:59 from the server's GETDATE(). Run at
                // 10:00, a document set for 08:00 today is past the cutoff and excluded, while one
                // set for late yesterday evening is returned.
                sqlConsult.Append("DECLARE @DateTime datetime = CAST(CONCAT(DATEADD(DAY,-1,CONVERT(date,GETDATE())), ' ','23:59:59') AS datetime);");
                sqlConsult.Append("SELECT SD.*, DT.[Name], TF.FechaInicial, TF.FechaFinal,");
                sqlConsult.Append("CASE");
                sqlConsult.Append("  WHEN SD.[ExecutionType]  = 0 THEN 'Única'");
                sqlConsult.Append("  ELSE 'Recurrente'");
                sqlConsult.Append("END AS [ExecutionTypeTxt],");
                sqlConsult.Append("CASE");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 0 THEN 'Por iniciar'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 1 THEN 'En proceso'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 2 THEN 'Finalizado'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 3 THEN 'Error'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 4 THEN 'Reintentar'");
                sqlConsult.Append("  WHEN SD.[STATUS]  = 5 THEN 'Reagendado'");
                sqlConsult.Append("  ELSE 'Error'");
                sqlConsult.Append($"END AS [StatusTxt], SC.StartDate, CASE WHEN SD.[Status] = {Convert.ToInt32(eStatus.FINISHED)} THEN SC.EndDate " +
                    "ELSE null END AS [EndDate] ");
                sqlConsult.Append($"FROM {HeaderTableName} SD ");
                sqlConsult.Append("INNER JOIN DocumentType DT ON DT.DocumentKey = SD.DocumentKey ");
                sqlConsult.Append("LEFT JOIN DownloadCenterTemplateFields TF ON TF.IdDocumentoProgramado = SD.NUM_DOC ");
                sqlConsult.Append("INNER JOIN (SELECT SchedulingDocumentId, MIN(StartDate) AS StartDate, MAX(EndDate) AS EndDate " +
                    "FROM SchedulingCompanies GROUP BY SchedulingDocumentId) SC ON SC.SchedulingDocumentId = SD.NUM_DOC ");
                // Selects only documents still in the TOSTART state whose execution time is at or
                // before the cutoff, meaning runs from before today that never began.
                sqlConsult.Append($"WHERE SD.NUM_DOC > 0 AND SD.Status = {Convert.ToInt32(eStatus.TOSTART)} AND SD.ExecutionDate <= @DateTime ORDER BY SD.ExecutionDate;");

                return SqlHelper.ExecuteDatatable(sqlConsult.ToString(), ConnectionString);
            }
            catch (Exception Ex)
            {
                throw new Exception("GetNotExecutedDocumentsScheduling: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Returns automatic documents scheduled from the given date that have not started
        /// </summary>
        /// <returns>List of <see cref="CLS_SchedulingDocument_Info"/></returns>
        public List<CLS_SchedulingDocument_Info> GetDocumentSchedulingWithOutExecuting(string DocumentKey, string SchedulingKey, DateTime Date)
        {
            List<CLS_SchedulingDocument_Info> ListSchedulingDocumentInfo = new List<CLS_SchedulingDocument_Info>();
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingDocument");
                }

                StringBuilder sqlConsult = new StringBuilder();

                // All conditions must hold: same document and scheduling keys, the Automatic flag
                // set, status 0, and an execution day on or after Date's day. Both key values are
                // escaped before they are embedded.
                sqlConsult.Append($"SELECT * FROM {HeaderTableName} WHERE NUM_DOC > 0 AND DocumentKey = '{EscapeSql(DocumentKey)}' AND SchedulingKey = '{EscapeSql(SchedulingKey)}' AND [Automatic] = 1 " +
                    $"AND [Status] = 0 AND CONVERT(DATE, ExecutionDate) >=  CONVERT(DATE, '{Date.ToString("yyyy-MM-dd")}');");

                var Response = SqlHelper.ExecuteDatatable(sqlConsult.ToString(), ConnectionString);

                if (Response != null && Response.Rows.Count > 0)
                {
                    foreach (DataRow row in Response.Rows)
                    {
                        ListSchedulingDocumentInfo.Add(GetEntityObject(row));
                    }
                }

                return ListSchedulingDocumentInfo;
            }
            catch (Exception Ex)
            {
                throw new Exception("GetDocumentSchedulingWithOutExecuting: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Returns automatic documents scheduled in date range by status and sent flag
        /// </summary>
        /// <returns>List of <see cref="CLS_SchedulingDocument_Info"/></returns>
        public List<CLS_SchedulingDocument_Info> GetRecurringDocumentSchedulingByDateAndStatus(DateTime StartDate, DateTime EndDate, eStatus Status, bool Sent)
        {
            List<CLS_SchedulingDocument_Info> ListSchedulingDocumentInfo = new List<CLS_SchedulingDocument_Info>();

            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingDocument");
                }

                StringBuilder sqlConsult = new StringBuilder();

                // Filters automatic documents by status, by inclusive day range on ExecutionDate,
                // and by the Sent flag, which is written as 1 or 0 to match the stored bit.
                sqlConsult.Append($"SELECT * FROM {HeaderTableName} SD WHERE NUM_DOC > 0 AND [Automatic] = 1 AND [Status] = {Convert.ToInt32(Status)} AND " +
                    $"CONVERT(DATE, SD.ExecutionDate) >=  CONVERT(DATE, '{StartDate.ToString("yyyy-MM-dd")}') AND " +
                    $"CONVERT(DATE, SD.ExecutionDate) <=  CONVERT(DATE, '{EndDate.ToString("yyyy-MM-dd")}') AND Sent = {(Sent ? 1 : 0)};");

                var Response = SqlHelper.ExecuteDatatable(sqlConsult.ToString(), ConnectionString);

                if (Response != null && Response.Rows.Count > 0)
                {
                    foreach (DataRow row in Response.Rows)
                    {
                        ListSchedulingDocumentInfo.Add(GetEntityObject(row));
                    }
                }

                return ListSchedulingDocumentInfo;
            }
            catch (Exception Ex)
            {
                throw new Exception("GetRecurringDocumentSchedulingByDateAndStatus: " + Ex.Message, Ex);
            }
        }

        #endregion

        /// <summary>
        /// Returns an <see cref="CLS_SchedulingDocument_Info"/>
        /// </summary>
        /// <returns><see cref="CLS_SchedulingDocument_Info"/> built from the row</returns>
        public CLS_SchedulingDocument_Info GetEntityObject(DataRow row)
        {
            try
            {
                // A row with no columns cannot be mapped. Any column named below that is absent
                // from the table also throws, through the DataRow indexer, and is rewrapped with
                // this method's name.
                if (row.ItemArray.Length == 0)
                {
                    throw new Exception("El row no tiene elementos validos");
                }

                // Every column is copied only when it is not DBNull. A null database value
                // therefore leaves the property at whatever default the entity type gives it.
                CLS_SchedulingDocument_Info CLS_SchedulingDocument_Info = new CLS_SchedulingDocument_Info();

                // DataRow's column lookup falls back to a case-insensitive match, so "num_doc"
                // finds the NUM_DOC column used in the SQL text.
                if (row["num_doc"] != DBNull.Value)
                {
                    CLS_SchedulingDocument_Info.Id = Convert.ToInt32(row["num_doc"]);
                }

                // Column names come from nameof, so each entity property name must equal a header
                // column name. Renaming a property without renaming the column breaks the mapping.
                if (row[nameof(CLS_SchedulingDocument_Info.ExecutionDate)] != DBNull.Value)
                {
                    CLS_SchedulingDocument_Info.ExecutionDate = Convert.ToDateTime(row[nameof(CLS_SchedulingDocument_Info.ExecutionDate)]);
                }

                if (row[nameof(CLS_SchedulingDocument_Info.DocumentKey)] != DBNull.Value)
                {
                    CLS_SchedulingDocument_Info.DocumentKey = row[nameof(CLS_SchedulingDocument_Info.DocumentKey)].ToString();
                }

                if (row[nameof(CLS_SchedulingDocument_Info.Result)] != DBNull.Value)
                {
                    CLS_SchedulingDocument_Info.Result = row[nameof(CLS_SchedulingDocument_Info.Result)].ToString();
                }

                if (row[nameof(CLS_SchedulingDocument_Info.Status)] != DBNull.Value)
                {
                    // Stored integers are cast straight to the enums. An integer with no named
                    // member still casts, and it becomes an unnamed enum value rather than an
                    // error.
                    CLS_SchedulingDocument_Info.Status = (eStatus)Convert.ToInt32(row[nameof(CLS_SchedulingDocument_Info.Status)]);
                }

                if (row[nameof(CLS_SchedulingDocument_Info.Automatic)] != DBNull.Value)
                {
                    // Convert.ToBoolean accepts the bit value the database returns, and this is
                    // how Automatic, Manual and Sent are all read.
                    CLS_SchedulingDocument_Info.Automatic = Convert.ToBoolean(row[nameof(CLS_SchedulingDocument_Info.Automatic)]);
                }

                if (row[nameof(CLS_SchedulingDocument_Info.Manual)] != DBNull.Value)
                {
                    CLS_SchedulingDocument_Info.Manual = Convert.ToBoolean(row[nameof(CLS_SchedulingDocument_Info.Manual)]);
                }

                if (row[nameof(CLS_SchedulingDocument_Info.ExecutionType)] != DBNull.Value)
                {
                    CLS_SchedulingDocument_Info.ExecutionType = (eExecutionType)Convert.ToInt32(row[nameof(CLS_SchedulingDocument_Info.ExecutionType)]);
                }

                if (row[nameof(CLS_SchedulingDocument_Info.Information)] != DBNull.Value)
                {
                    CLS_SchedulingDocument_Info.Information = row[nameof(CLS_SchedulingDocument_Info.Information)].ToString();
                }

                if (row[nameof(CLS_SchedulingDocument_Info.RescheduledDocumentId)] != DBNull.Value)
                {
                    CLS_SchedulingDocument_Info.RescheduledDocumentId = Convert.ToInt32(row[nameof(CLS_SchedulingDocument_Info.RescheduledDocumentId)]);
                }

                if (row[nameof(CLS_SchedulingDocument_Info.SchedulingKey)] != DBNull.Value)
                {
                    CLS_SchedulingDocument_Info.SchedulingKey = row[nameof(CLS_SchedulingDocument_Info.SchedulingKey)].ToString();
                }

                if (row[nameof(CLS_SchedulingDocument_Info.Sent)] != DBNull.Value)
                {
                    CLS_SchedulingDocument_Info.Sent = Convert.ToBoolean(row[nameof(CLS_SchedulingDocument_Info.Sent)]);
                }

                if (row[nameof(CLS_SchedulingDocument_Info.ProcessAs)] != DBNull.Value)
                {
                    CLS_SchedulingDocument_Info.ProcessAs = (eProcessAs)Convert.ToInt32(row[nameof(CLS_SchedulingDocument_Info.ProcessAs)]);
                }

                // The returned object is always newly built. Nothing is cached between calls.
                return CLS_SchedulingDocument_Info;
            }
            catch (Exception Ex)
            {
                // Callers that loop over rows add their own prefix, so the innermost
                // "GetEntityObject:" text shows that a mapping step failed.
                throw new Exception("GetEntityObject: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Returns document's Id inserted
        /// </summary>
        /// <param name="SchedulingDocumentInfo">view <see cref="CLS_SchedulingDocument_Info"/></param>
        /// <returns>Id inserted</returns>
        public Int32 Insert(CLS_SchedulingDocument_Info SchedulingDocumentInfo)
        {
            try
            {
                // A null entity is rejected before any work. The string is passed as
                // ArgumentNullException's paramName argument, and the outer catch then rewraps it
                // as "Insert: ...".
                if (SchedulingDocumentInfo == null)
                {
                    throw new ArgumentNullException("El objeto no debe ser vacio");
                }

                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingDocument");
                }

                // Each entry pairs a column name from nameof with its value as a string and a
                // field type for the book layer. Enums are sent as integers, booleans as their
                // ToString text, and Result, Information and SchedulingKey use the same field
                // type.
                List<CLS_FieldValues> FieldValues = new List<CLS_FieldValues>
                {
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.DocumentKey),SchedulingDocumentInfo.DocumentKey,ModEnums.FieldType.CADENA),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.Status),Convert.ToInt32(SchedulingDocumentInfo.Status).ToString(),ModEnums.FieldType.NUMERICO),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.Manual),SchedulingDocumentInfo.Manual.ToString(),ModEnums.FieldType.SI_NO),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.Automatic),SchedulingDocumentInfo.Automatic.ToString(),ModEnums.FieldType.SI_NO),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.ExecutionType),Convert.ToInt32(SchedulingDocumentInfo.ExecutionType).ToString(),ModEnums.FieldType.NUMERICO),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.Result),SchedulingDocumentInfo.Result,ModEnums.FieldType.DIRECCION),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.Information),SchedulingDocumentInfo.Information,ModEnums.FieldType.DIRECCION),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.RescheduledDocumentId),SchedulingDocumentInfo.RescheduledDocumentId.ToString(),ModEnums.FieldType.NUMERICO),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.SchedulingKey),SchedulingDocumentInfo.SchedulingKey,ModEnums.FieldType.DIRECCION),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.Sent),SchedulingDocumentInfo.Sent.ToString(),ModEnums.FieldType.SI_NO),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.ProcessAs),Convert.ToInt32(SchedulingDocumentInfo.ProcessAs).ToString(),ModEnums.FieldType.NUMERICO),
                };

                // DateTime.MinValue marks an unset date, and in that case the ExecutionDate column
                // is left out of the insert. Any other value is converted with the current
                // culture's ToString format.
                if (SchedulingDocumentInfo.ExecutionDate != DateTime.MinValue)
                {
                    FieldValues.Add(new CLS_FieldValues(nameof(SchedulingDocumentInfo.ExecutionDate), SchedulingDocumentInfo.ExecutionDate.ToString().Trim(), ModEnums.FieldType.FECHA_TIEMPO));
                }

                // The book layer writes the row and returns the new document's id, and this method
                // passes that id straight back to the caller.
                return Minetra.eBOOK.DataLayer.Functions.InsertinBook(BookName, FieldValues, null, this.ConnectionString);
            }
            catch (Exception Ex)
            {
                throw new Exception("Insert: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Returns document's Id updated
        /// </summary>
        /// <param name="SchedulingDocumentInfo">view <see cref="CLS_SchedulingDocument_Info"/></param>
        /// <returns>Id updated</returns>
        public Int32 Update(CLS_SchedulingDocument_Info SchedulingDocumentInfo)
        {
            try
            {
                if (SchedulingDocumentInfo == null)
                {
                    throw new ArgumentNullException("El objeto no debe ser vacio");
                }

                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingDocument");
                }

                // Builds the same field list as Insert, except that Result is trimmed here. A null
                // Result stays null because of the ?. operator.
                List<CLS_FieldValues> FieldValues = new List<CLS_FieldValues>
                {
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.DocumentKey),SchedulingDocumentInfo.DocumentKey,ModEnums.FieldType.CADENA),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.Status),Convert.ToInt32(SchedulingDocumentInfo.Status).ToString(),ModEnums.FieldType.NUMERICO),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.Manual),SchedulingDocumentInfo.Manual.ToString(),ModEnums.FieldType.SI_NO),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.Automatic),SchedulingDocumentInfo.Automatic.ToString(),ModEnums.FieldType.SI_NO),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.ExecutionType),Convert.ToInt32(SchedulingDocumentInfo.ExecutionType).ToString(),ModEnums.FieldType.NUMERICO),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.Result),SchedulingDocumentInfo.Result?.Trim(),ModEnums.FieldType.DIRECCION),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.Information),SchedulingDocumentInfo.Information,ModEnums.FieldType.DIRECCION),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.RescheduledDocumentId),SchedulingDocumentInfo.RescheduledDocumentId.ToString(),ModEnums.FieldType.NUMERICO),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.SchedulingKey),SchedulingDocumentInfo.SchedulingKey,ModEnums.FieldType.DIRECCION),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.Sent),SchedulingDocumentInfo.Sent.ToString(),ModEnums.FieldType.SI_NO),
                    new CLS_FieldValues(nameof(SchedulingDocumentInfo.ProcessAs),Convert.ToInt32(SchedulingDocumentInfo.ProcessAs).ToString(),ModEnums.FieldType.NUMERICO),
                };

                // As in Insert, an unset ExecutionDate is omitted from the field list. It is then
                // not sent to UpdateinBook at all.
                if (SchedulingDocumentInfo.ExecutionDate != DateTime.MinValue)
                {
                    FieldValues.Add(new CLS_FieldValues(nameof(SchedulingDocumentInfo.ExecutionDate), SchedulingDocumentInfo.ExecutionDate.ToString().Trim(), ModEnums.FieldType.FECHA_TIEMPO));
                }

                // The row is addressed by SchedulingDocumentInfo.Id, so the entity must carry the
                // id of an existing document for the update to target it.
                return Minetra.eBOOK.DataLayer.Functions.UpdateinBook(BookName, FieldValues, null, SchedulingDocumentInfo.Id, this.ConnectionString);
            }
            catch (Exception Ex)
            {
                throw new Exception("Insert: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Sets the SENT flag on many documents with a single UPDATE. The ids are collected from
        /// the list, so one round trip covers the whole batch.
        /// </summary>
        public void UpdateSentField(List<CLS_SchedulingDocument_Info> ListSchedulingDocument, bool Sent)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingDocument");
                }

                // A null or empty list is a no-op and sends no SQL, which avoids building an empty
                // IN () clause.
                if (ListSchedulingDocument == null || !ListSchedulingDocument.Any())
                {
                    return;
                }

                var ids = new StringBuilder();

                foreach (var item in ListSchedulingDocument)
                {
                    // Null items and non-positive ids are skipped. For items with ids 5, null, 0
                    // and 9, the list becomes "5, 9". Duplicate ids are harmless inside IN.
                    if (item != null && item.Id > 0)
                    {
                        if (ids.Length == 0)
                        {
                            ids.Append(item.Id);
                        }
                        else
                        {
                            ids.Append($", { item.Id}");
                        }
                    }
                }

                // If every item was skipped, nothing is executed.
                if (ids.Length <= 0)
                {
                    return;
                }

                // This statement has no NUM_DOC > 0 condition, but negative ids were already
                // excluded when the list was built.
                string sqlConsult = $@"UPDATE {HeaderTableName} SET SENT = {(Sent ? 1 : 0)} WHERE NUM_DOC IN ({ids.ToString()});";

                SqlHelper.ExecuteNonQuery(sqlConsult, ConnectionString);
            }
            catch (Exception Ex)
            {
                throw new Exception("UpdateSentField: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Returns whether the scheduled document was sent
        /// </summary>
        /// <param name="SchedulingDocumentId">Id to find a document</param>
        /// <returns>True if the document is marked as sent</returns>
        public Boolean IsSent(int SchedulingDocumentId)
        {
            try
            {
                // Defaults to false, so a missing or soft-deleted document reads as not sent.
                bool response = false;

                // Selects only the Sent column, so the result's first cell is read below by
                // position.
                var dataTableResponse = SqlHelper.ExecuteDatatable($"SELECT TOP 1 {nameof(CLS_SchedulingDocument_Info.Sent)} FROM {HeaderTableName} " +
                    $" WHERE NUM_DOC > 0 AND NUM_DOC = { SchedulingDocumentId};", ConnectionString);

                if (dataTableResponse != null && dataTableResponse.Rows.Count > 0)
                {
                    // Only the first row's single column is converted. TOP 1 ensures at most one
                    // row comes back.
                    response = Convert.ToBoolean(dataTableResponse.Rows[0][0]);
                }

                return response;
            }
            catch (Exception ex)
            {
                throw new Exception("IsSent: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Returns the result of the method
        /// </summary>
        /// <param name="Id">Id to delete</param>
        /// <returns>Result of the execution</returns>
        public int LogicallyDelete(Int32 Id)
        {
            try
            {
                StringBuilder sqlStr = new StringBuilder();

                // The WHERE matches the exact value, so a second call with 42 finds no row. The
                // negated row can still be reached by passing -42 to Delete.
                sqlStr.AppendLine($"UPDATE {HeaderTableName} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {Id}");
                sqlStr.AppendLine("SELECT @@RowCount");

                return Convert.ToInt32(SqlHelper.ExecuteNonQuery(sqlStr.ToString(), ConnectionString));
            }
            catch (Exception Ex)
            {
                throw new Exception("LogicallyDelete: " + Ex.Message, Ex);
            }
        }

        /// <summary>
        /// Returns the result of the method
        /// </summary>
        /// <param name="Id">Id to delete</param>
        /// <returns>Result of the execution</returns>
        public int Delete(Int32 Id)
        {
            try
            {
                StringBuilder sqlStr = new StringBuilder();

                sqlStr.AppendLine($"DELETE FROM {HeaderTableName} WHERE NUM_DOC = {Id}");

                return Convert.ToInt32(SqlHelper.ExecuteNonQuery(sqlStr.ToString(), ConnectionString));
            }
            catch (Exception Ex)
            {
                throw new Exception("Delete: " + Ex.Message, Ex);
            }
        }
    }
}
