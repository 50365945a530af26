/*
 * Reads, inserts and updates process-run header records whose table name is looked up at call time
 * from the book name through CLS_MAESTRA. It also recomputes a run's two counters from
 * SATProcessCFDI rows. Both public readers fetch a DataTable and pass its first row to the private
 * row mapper. Insert and Update build the same ordered list of field name/value pairs and hand it,
 * with the book name, to Functions. Every instance method writes the resolved table name into the
 * shared HeaderTableName field before using it and does nothing further when the name comes back
 * empty, while the static UpdateAmounts works from the global book connection string instead of
 * the instance's ConnectionString.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;

using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;

using System.Data;
using System.Data.SqlClient;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess
{
    /// <summary>
    /// Instances take their connection from global configuration at construction, and a caller may
    /// overwrite ConnectionString afterwards. All instance methods read the property at call time,
    /// so the value in place at the moment of the call is the one used.
    /// </summary>
    public class CLS_ResultSATProcess_DAL
    {

        /// <summary>
        /// Used both as the key CLS_MAESTRA resolves to a header table name and as the book
        /// identifier passed to Functions, so changing it redirects every method of this class at
        /// once.
        /// </summary>
        public const string BookName = "ResultSATProcessENC";
        /// <summary>
        /// Stays null when the global system connection string is null or empty, in which case the
        /// caller must set it before any instance method is used.
        /// </summary>
        public string ConnectionString { get; set; }

        /// <summary>
        /// Overwritten at the start of every instance method, so it never serves as a cache: each
        /// method reads only the value it has just written itself.
        /// </summary>
        string HeaderTableName = string.Empty;

        public CLS_ResultSATProcess_DAL()
        {
            // Both the empty and the null case are rejected, so the property is assigned only a
            // non-empty value.
            if (LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString != string.Empty && LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString != null)
            {
                this.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
            }
        }


        /// <summary>
        /// Returns the record whose NUM_DOC equals num_doc, or null when the table name can't be
        /// resolved or no row matches; num_doc is an int, so it is formatted straight into the
        /// query text as digits.
        /// </summary>
        public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_ResultSATProcess_Info GetEntityObject(int num_doc)
        {
            CLS_MAESTRA Maestra = new CLS_MAESTRA();
            Maestra.ConnectionString = this.ConnectionString;
            // Resolving the name on every call means a change in the book-to-table mapping is
            // picked up without recreating this object.
            this.HeaderTableName = Maestra.GetHeaderTableName(BookName);

            if (!string.IsNullOrEmpty(this.HeaderTableName))
            {
                DataTable dtable =
                SqlHelper.ExecuteDatatable(string.Format("select * from {0} where NUM_DOC = {1} ;", this.HeaderTableName, num_doc), this.ConnectionString);

                // If more than one row carried the same NUM_DOC, only the first returned row would
                // be mapped.
                if (dtable != null && dtable.Rows.Count > 0)
                {
                    return GetEntityObject(dtable.Rows[0]);
                }
            }
            return null;
        }

        /// <summary>
        /// A session may own several header rows; ordering by num_doc descending with top 1 picks
        /// the highest-numbered one, e.g. rows 12 and 15 both with SessionId 7 yield row 15.
        /// Returns null when nothing matches or the table name is empty.
        /// </summary>
        public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_ResultSATProcess_Info GetEntityObjectBySessionId(int SessionId)
        {
            CLS_MAESTRA Maestra = new CLS_MAESTRA();
            Maestra.ConnectionString = this.ConnectionString;
            this.HeaderTableName = Maestra.GetHeaderTableName(BookName);

            if (!string.IsNullOrEmpty(this.HeaderTableName))
            {
                DataTable dtable =
                SqlHelper.ExecuteDatatable(string.Format("select top 1 * from {0} where {1}={2} order by num_doc desc;", this.HeaderTableName, "SessionId", SessionId), this.ConnectionString);

                if (dtable != null && dtable.Rows.Count > 0)
                {
                    return GetEntityObject(dtable.Rows[0]);
                }
            }
            return null;
        }

        /// <summary>
        /// Maps one header row onto a new entity. Every column from NUM_DOC to SessionId is indexed
        /// directly, so a result set lacking any of them throws; only CFDIStatus and
        /// CancellationStatus are checked with Columns.Contains and may be absent.
        /// </summary>
        private LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_ResultSATProcess_Info GetEntityObject(DataRow row)
        {
            if (row != null)
            {
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_ResultSATProcess_Info entity_obj = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_ResultSATProcess_Info();

                if (row["NUM_DOC"] != DBNull.Value) { entity_obj.Id = Convert.ToInt32(row["NUM_DOC"]); }
                if (row["ProcessUser"] != DBNull.Value) { entity_obj.ProcessUser = row["ProcessUser"].ToString(); }
                // Date columns are the only ones given an explicit fallback: a NULL becomes
                // DateTime.MinValue, which callers can test for as "not set".
                if (row["InitialDate"] != DBNull.Value) { entity_obj.InitialDate = Convert.ToDateTime(row["InitialDate"]); } else { entity_obj.InitialDate = DateTime.MinValue; }
                if (row["FinalDate"] != DBNull.Value) { entity_obj.FinalDate = Convert.ToDateTime(row["FinalDate"]); } else { entity_obj.FinalDate = DateTime.MinValue; }
                // For boolean, integer and text columns a NULL skips the assignment and leaves
                // whatever value the entity's constructor gave that property.
                if (row["SaveInvoice"] != DBNull.Value) { entity_obj.SaveInvoice = Convert.ToBoolean(row["SaveInvoice"]); }
                if (row["SaveReceived"] != DBNull.Value) { entity_obj.SaveReceived = Convert.ToBoolean(row["SaveReceived"]); }
                if (row["Complement"] != DBNull.Value) { entity_obj.Complement = row["Complement"].ToString(); }
                if (row["StartOn"] != DBNull.Value) { entity_obj.StartOn = Convert.ToDateTime(row["StartOn"]); } else { entity_obj.StartOn = DateTime.MinValue; }
                if (row["EndOn"] != DBNull.Value) { entity_obj.EndOn = Convert.ToDateTime(row["EndOn"]); } else { entity_obj.EndOn = DateTime.MinValue; }
                if (row["SearchFinished"] != DBNull.Value) { entity_obj.SearchFinished = Convert.ToBoolean(row["SearchFinished"]); }
                if (row["DownloadFinished"] != DBNull.Value) { entity_obj.DownloadFinished = Convert.ToBoolean(row["DownloadFinished"]); }
                if (row["ImportFinished"] != DBNull.Value) { entity_obj.ImportFinished = Convert.ToBoolean(row["ImportFinished"]); }
                if (row["AmountFind"] != DBNull.Value) { entity_obj.AmountFind = Convert.ToInt32(row["AmountFind"]); }
                if (row["AmountDownload"] != DBNull.Value) { entity_obj.AmountDownload = Convert.ToInt32(row["AmountDownload"]); }
                if (row["AmountImport"] != DBNull.Value) { entity_obj.AmountImport = Convert.ToInt32(row["AmountImport"]); }
                if (row["Overwrite"] != DBNull.Value) { entity_obj.Overwrite = Convert.ToBoolean(row["Overwrite"]); }
                if (row["ImportClients"] != DBNull.Value) { entity_obj.ImportClients = Convert.ToBoolean(row["ImportClients"]); }
                if (row["ImportSuppliers"] != DBNull.Value) { entity_obj.ImportSuppliers = Convert.ToBoolean(row["ImportSuppliers"]); }
                if (row["ImportProducts"] != DBNull.Value) { entity_obj.ImportProducts = Convert.ToBoolean(row["ImportProducts"]); }
                if (row["ImportEmployes"] != DBNull.Value) { entity_obj.ImportEmployes = Convert.ToBoolean(row["ImportEmployes"]); }
                if (row["ImportSuplierProduct"] != DBNull.Value) { entity_obj.ImportSuplierProduct = Convert.ToBoolean(row["ImportSuplierProduct"]); }
                if (row["ImportEmployesProduct"] != DBNull.Value) { entity_obj.ImportEmployesProduct = Convert.ToBoolean(row["ImportEmployesProduct"]); }
                if (row["Cookie"] != DBNull.Value) { entity_obj.Cookie = row["Cookie"].ToString(); }
                if (row["Comments"] != DBNull.Value) { entity_obj.Comments = row["Comments"].ToString(); }
                if (row["ImportFinished2"] != DBNull.Value) { entity_obj.ImportFinished2 = Convert.ToBoolean(row["ImportFinished2"]); }
                if (row["CancIssued"] != DBNull.Value) { entity_obj.CancIssued = Convert.ToInt32(row["CancIssued"]); }
                if (row["CancReceived"] != DBNull.Value) { entity_obj.CancReceived = Convert.ToInt32(row["CancReceived"]); }
                if (row["Duracion"] != DBNull.Value) { entity_obj.Duracion = row["Duracion"].ToString(); }
                if (row["AproxD"] != DBNull.Value) { entity_obj.AproxD = row["AproxD"].ToString(); }
                if (row["AproxH"] != DBNull.Value) { entity_obj.AproxH = row["AproxH"].ToString(); }
                if (row["AproxM"] != DBNull.Value) { entity_obj.AproxM = row["AproxM"].ToString(); }
                if (row["KeepFiles"] != DBNull.Value) { entity_obj.KeepFiles = Convert.ToBoolean(row["KeepFiles"]); }
                if (row["RetryImport"] != DBNull.Value) { entity_obj.RetryImport = Convert.ToInt32(row["RetryImport"]); }
                if (row["RetryImportReceived"] != DBNull.Value) { entity_obj.RetryImportReceived = Convert.ToInt32(row["RetryImportReceived"]); }

                // SessionId is the key that GetEntityObjectBySessionId and UpdateAmounts select
                // on.
                if (row["SessionId"] != DBNull.Value) { entity_obj.SessionId = Convert.ToInt32(row["SessionId"]); }

                // The Contains check lets this mapper read tables created before these two columns
                // existed; a missing column leaves the property at its default.
                if (row.Table.Columns.Contains("CFDIStatus") && row["CFDIStatus"] != DBNull.Value) { entity_obj.CFDIStatus = row["CFDIStatus"].ToString(); }
                if (row.Table.Columns.Contains("CancellationStatus") && row["CancellationStatus"] != DBNull.Value) { entity_obj.CancellationStatus = row["CancellationStatus"].ToString(); }

                return entity_obj;
            }
            else
            {
                // Reached only through a direct call with null, because both public readers pass
                // Rows[0] after confirming the table has at least one row.
                throw new ArgumentNullException("El Valor del registro especificado está vacio.");
            }
        }

        /// <summary>
        /// Returns whatever Functions.InsertinBook reports, or 0 when EntityObject is null or the
        /// table name can't be resolved. Id is not in the field list, so the entity's Id has no
        /// effect on the insert.
        /// </summary>
        public int Insert(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_ResultSATProcess_Info EntityObject)
        {
            int result = 0;
            List<CLS_FieldValues> Fields;
            try
            {
                if (EntityObject != null)
                {
                    Fields = new List<CLS_FieldValues>();

                    // Text properties use the two-argument constructor with no field-type tag and
                    // are passed as they are, including null.
                    Fields.Add(new CLS_FieldValues("ProcessUser", EntityObject.ProcessUser));
                    // Dates are turned to text with DateTime.ToString(), which follows the current
                    // culture's format, and tagged Date so Functions knows how to treat the text;
                    // a date read back from a NULL column as MinValue is written as that MinValue
                    // text.
                    Fields.Add(new CLS_FieldValues("InitialDate", EntityObject.InitialDate.ToString(), ModEnums.FieldType.Date));
                    Fields.Add(new CLS_FieldValues("FinalDate", EntityObject.FinalDate.ToString(), ModEnums.FieldType.Date));
                    // bool.ToString() yields "True" or "False"; the Boolean tag tells Functions to
                    // interpret that text rather than store it verbatim.
                    Fields.Add(new CLS_FieldValues("SaveInvoice", EntityObject.SaveInvoice.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("SaveReceived", EntityObject.SaveReceived.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("Complement", EntityObject.Complement));
                    Fields.Add(new CLS_FieldValues("StartOn", EntityObject.StartOn.ToString(), ModEnums.FieldType.Date));
                    Fields.Add(new CLS_FieldValues("EndOn", EntityObject.EndOn.ToString(), ModEnums.FieldType.Date));
                    Fields.Add(new CLS_FieldValues("SearchFinished", EntityObject.SearchFinished.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("DownloadFinished", EntityObject.DownloadFinished.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("ImportFinished", EntityObject.ImportFinished.ToString(), ModEnums.FieldType.Boolean));
                    // Integer properties are written as their decimal ToString() text with the
                    // Integer tag, e.g. 42 becomes "42".
                    Fields.Add(new CLS_FieldValues("AmountFind", EntityObject.AmountFind.ToString(), ModEnums.FieldType.Integer));
                    Fields.Add(new CLS_FieldValues("AmountDownload", EntityObject.AmountDownload.ToString(), ModEnums.FieldType.Integer));
                    Fields.Add(new CLS_FieldValues("AmountImport", EntityObject.AmountImport.ToString(), ModEnums.FieldType.Integer));
                    Fields.Add(new CLS_FieldValues("Overwrite", EntityObject.Overwrite.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("ImportClients", EntityObject.ImportClients.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("ImportSuppliers", EntityObject.ImportSuppliers.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("ImportProducts", EntityObject.ImportProducts.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("ImportEmployes", EntityObject.ImportEmployes.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("ImportSuplierProduct", EntityObject.ImportSuplierProduct.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("ImportEmployesProduct", EntityObject.ImportEmployesProduct.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("Cookie", EntityObject.Cookie));
                    Fields.Add(new CLS_FieldValues("Comments", EntityObject.Comments));
                    Fields.Add(new CLS_FieldValues("ImportFinished2", EntityObject.ImportFinished2.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("CancIssued", EntityObject.CancIssued.ToString(), ModEnums.FieldType.Integer));
                    Fields.Add(new CLS_FieldValues("CancReceived", EntityObject.CancReceived.ToString(), ModEnums.FieldType.Integer));
                    Fields.Add(new CLS_FieldValues("Duracion", EntityObject.Duracion));
                    Fields.Add(new CLS_FieldValues("AproxD", EntityObject.AproxD));
                    Fields.Add(new CLS_FieldValues("AproxH", EntityObject.AproxH));
                    Fields.Add(new CLS_FieldValues("AproxM", EntityObject.AproxM));
                    Fields.Add(new CLS_FieldValues("KeepFiles", EntityObject.KeepFiles.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("RetryImport", EntityObject.RetryImport.ToString(), ModEnums.FieldType.Integer));
                    Fields.Add(new CLS_FieldValues("RetryImportReceived", EntityObject.RetryImportReceived.ToString(), ModEnums.FieldType.Integer));
                    Fields.Add(new CLS_FieldValues("SessionId", EntityObject.SessionId.ToString(), ModEnums.FieldType.Integer));

                    // Unlike the reader, the writer always includes these two columns, so the
                    // target table must have them for an insert to succeed.
                    Fields.Add(new CLS_FieldValues("CFDIStatus", EntityObject.CFDIStatus));
                    Fields.Add(new CLS_FieldValues("CancellationStatus", EntityObject.CancellationStatus));
                    
                    // The table name is resolved only after the list is built and serves here
                    // purely as an existence check, since InsertinBook receives the book name
                    // rather than the table name.
                    CLS_MAESTRA Maestra = new CLS_MAESTRA();
                    Maestra.ConnectionString = ConnectionString;
                    this.HeaderTableName = Maestra.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(this.HeaderTableName))
                    {
                        result = Functions.InsertinBook(BookName, Fields, null, ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {
                // Whatever fails inside the try reaches the caller as a plain Exception carrying
                // only the original message, so callers can't catch by the original exception
                // type.
                throw new Exception(ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Sends the same fields in the same order as Insert; when a column is added, both lists
        /// and the row mapper must change together. Returns Functions.UpdateinBook's result, or 0
        /// when EntityObject is null or the table name is empty.
        /// </summary>
        public int Update(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_ResultSATProcess_Info EntityObject)
        {
            int result = 0;
            List<CLS_FieldValues> Fields;
            try
            {
                if (EntityObject != null)
                {
                    Fields = new List<CLS_FieldValues>();

                    // Every column is sent on each update, so a property left at its default
                    // overwrites the stored value rather than keeping it.
                    Fields.Add(new CLS_FieldValues("ProcessUser", EntityObject.ProcessUser));
                    Fields.Add(new CLS_FieldValues("InitialDate", EntityObject.InitialDate.ToString(), ModEnums.FieldType.Date));
                    Fields.Add(new CLS_FieldValues("FinalDate", EntityObject.FinalDate.ToString(), ModEnums.FieldType.Date));
                    Fields.Add(new CLS_FieldValues("SaveInvoice", EntityObject.SaveInvoice.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("SaveReceived", EntityObject.SaveReceived.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("Complement", EntityObject.Complement));
                    Fields.Add(new CLS_FieldValues("StartOn", EntityObject.StartOn.ToString(), ModEnums.FieldType.Date));
                    Fields.Add(new CLS_FieldValues("EndOn", EntityObject.EndOn.ToString(), ModEnums.FieldType.Date));
                    Fields.Add(new CLS_FieldValues("SearchFinished", EntityObject.SearchFinished.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("DownloadFinished", EntityObject.DownloadFinished.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("ImportFinished", EntityObject.ImportFinished.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("AmountFind", EntityObject.AmountFind.ToString(), ModEnums.FieldType.Integer));
                    Fields.Add(new CLS_FieldValues("AmountDownload", EntityObject.AmountDownload.ToString(), ModEnums.FieldType.Integer));
                    Fields.Add(new CLS_FieldValues("AmountImport", EntityObject.AmountImport.ToString(), ModEnums.FieldType.Integer));
                    Fields.Add(new CLS_FieldValues("Overwrite", EntityObject.Overwrite.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("ImportClients", EntityObject.ImportClients.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("ImportSuppliers", EntityObject.ImportSuppliers.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("ImportProducts", EntityObject.ImportProducts.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("ImportEmployes", EntityObject.ImportEmployes.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("ImportSuplierProduct", EntityObject.ImportSuplierProduct.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("ImportEmployesProduct", EntityObject.ImportEmployesProduct.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("Cookie", EntityObject.Cookie));
                    Fields.Add(new CLS_FieldValues("Comments", EntityObject.Comments));
                    Fields.Add(new CLS_FieldValues("ImportFinished2", EntityObject.ImportFinished2.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("CancIssued", EntityObject.CancIssued.ToString(), ModEnums.FieldType.Integer));
                    Fields.Add(new CLS_FieldValues("CancReceived", EntityObject.CancReceived.ToString(), ModEnums.FieldType.Integer));
                    Fields.Add(new CLS_FieldValues("Duracion", EntityObject.Duracion));
                    Fields.Add(new CLS_FieldValues("AproxD", EntityObject.AproxD));
                    Fields.Add(new CLS_FieldValues("AproxH", EntityObject.AproxH));
                    Fields.Add(new CLS_FieldValues("AproxM", EntityObject.AproxM));
                    Fields.Add(new CLS_FieldValues("KeepFiles", EntityObject.KeepFiles.ToString(), ModEnums.FieldType.Boolean));
                    Fields.Add(new CLS_FieldValues("RetryImport", EntityObject.RetryImport.ToString(), ModEnums.FieldType.Integer));
                    Fields.Add(new CLS_FieldValues("RetryImportReceived", EntityObject.RetryImportReceived.ToString(), ModEnums.FieldType.Integer));
                    Fields.Add(new CLS_FieldValues("SessionId", EntityObject.SessionId.ToString(), ModEnums.FieldType.Integer));

                    Fields.Add(new CLS_FieldValues("CFDIStatus", EntityObject.CFDIStatus));
                    Fields.Add(new CLS_FieldValues("CancellationStatus", EntityObject.CancellationStatus));

                    CLS_MAESTRA Maestra = new CLS_MAESTRA();
                    Maestra.ConnectionString = ConnectionString;
                    this.HeaderTableName = Maestra.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(this.HeaderTableName))
                    {
                        // The row is chosen by EntityObject.Id, which the mapper fills from
                        // NUM_DOC; an entity not obtained through a reader carries whatever Id the
                        // caller set.
                        result = Functions.UpdateinBook(BookName, Fields, null, EntityObject.Id, ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {
                // As in Insert, the caller receives a plain Exception holding only the message
                // text.
                throw new Exception(ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Recomputes, for every header row with this SessionId, AmountFind as the number of
        /// SATProcessCFDI rows for the session and AmountDownload as the number of those with
        /// Downloaded=1; e.g. 10 CFDI rows of which 4 are downloaded give 10 and 4. Both updates
        /// run in one transaction that the batch's CATCH block rolls back on a SQL error.
        /// </summary>
        public static void UpdateAmounts(int SessionId)
        {
            try
            {
                // Uses CONN_STRING_BOOK for both the table-name lookup and the update, independent
                // of any instance's ConnectionString, which is why the method can be static.
                string HeaderTableName = new CLS_MAESTRA() { ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK }.GetHeaderTableName(BookName);
                // ExecuteDatatable is used only to run the batch; the returned table is discarded,
                // and any exception raised here is caught below and dropped, so the caller gets no
                // indication of success or failure.
                SqlHelper.ExecuteDatatable
                (
                string.Empty
                + string.Format("BEGIN TRY {0}", "\n")
                + string.Format("  BEGIN TRANSACTION {0}", "\n")
                + string.Format("      update {1} set AmountFind = (select count(cfdi.SessionId) from SATProcessCFDI cfdi where cfdi.SessionId={0}) where SessionId={0};\n", SessionId, HeaderTableName)
                + string.Format("      update {1} set AmountDownload = (select count(cfdi.SessionId) from SATProcessCFDI cfdi where cfdi.SessionId={0} and Downloaded=1) where SessionId={0};\n", SessionId, HeaderTableName)
                + string.Format("  COMMIT TRANSACTION {0}", "\n")
                + string.Format("END TRY {0}", "\n")
                + string.Format("BEGIN CATCH {0}", "\n")
                + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n")
                + string.Format("END CATCH {0}", "\n")
                , LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK
                );
            }
            catch (Exception)
            {
            }
        }
    }
}
