/*
 * Reads and writes incident records kept in the header table of the AnalysisIncidents book,
 * building SQL text and running it through SqlHelper or through the book insert and update
 * functions. The constructor resolves the connection string and the header table name once, and
 * most methods check that name before they run anything. The DataRow overload of GetEntityObject
 * maps rows to CLS_Incidents_Info, and both the single lookup by Id and the list lookup use it.
 * Deletion is logical: Delete negates NUM_DOC, and the queries that filter on NUM_DOC > 0 then
 * stop returning that row.
 */
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects.Historics;
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;

namespace SATProcessCore.DataLayer.Historics
{
    /// <summary>
    /// Clase de control y manejo de la lógica de acceso a incisencias de las solicitudes de información
    /// </summary>
    public class CLS_Incidents_DAL
    {
        /// <summary>
        /// Constructor de la clase
        /// </summary>
        public CLS_Incidents_DAL(string ConnectionString = "")
        {
            // An empty or whitespace argument, including the default "", falls back to the
            // system-wide configured connection string, so a caller only passes a value to target
            // another database.
            this.ConnectionString = string.IsNullOrWhiteSpace(ConnectionString) ? LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString : ConnectionString;
            // ConnectionString must be resolved before this object is built, because the
            // table-name lookups below run through it against that connection.
            MasterDAL = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = this.ConnectionString };
            // If the book cannot be resolved, HeaderTableName stays empty; most methods then throw
            // "No se encontro el book de encabezado", while GetEntityObjectList returns an empty
            // list instead.
            HeaderTableName = MasterDAL.GetHeaderTableName(BookName);
            DetailTableName = MasterDAL.GetDetailTableName(BookName);
        }

        #region Fields

        /// <summary>
        /// Used by the constructor to resolve table names and by GetAllIncidentsByHistoricMetadata
        /// to resolve the MetadatosHistoricos table at call time.
        /// </summary>
        private LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MasterDAL;

        /// <summary>
        /// Almacena el nombre del book de la solicitud
        /// </summary>
        public const string BookName = "AnalysisIncidents";

        /// <summary>
        /// Command timeout passed only by GetId; the other queries pass a literal 900.
        /// </summary>
        private const int CommandTimeOut = 999;

        /// <summary>
        /// Changing this after construction affects the queries but not the table names, which were
        /// already resolved with the original connection.
        /// </summary>
        public string ConnectionString { get; set; }

        #endregion Fields

        #region Functions

        #region Selects

        /// <summary>
        /// Obtiene un registro de incidencia
        /// </summary>
        /// <param name="Id">Id de la incidencia</param>
        public CLS_Incidents_Info GetEntityObject(int Id)
        {
            // Every method wraps failures in a new Exception whose message starts with a method
            // label and keeps the original as InnerException, so the full cause stays in the
            // chain.
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                    throw new Exception("No se encontro el book de encabezado " + BookName);

                // The NUM_DOC > 0 condition excludes rows logically deleted by Delete, so asking
                // for a deleted Id finds nothing.
                string Sql = string.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND NUM_DOC = {1};", HeaderTableName, Id);
                DataTable dtWC = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Sql, ConnectionString, 900);

                // When no row matches, the method returns the single static s_nullObject, which
                // every caller shares; callers should test IsNullObject rather than compare with
                // null.
                return dtWC.Rows.Count > 0 ? GetEntityObject(dtWC.Rows[0]) : s_nullObject;
            }
            catch (Exception ex)
            {
                throw new Exception("GetEntityObject: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Returns a joined view of unsolved analyses, their detail months and the incidents of
        /// those months that are not yet incorporated.
        /// </summary>
        public DataTable GetIncidents(int AnalysisID)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                    throw new Exception("No se encontro el book de encabezado " + BookName);

                // An AnalysisID of zero or less adds no filter and returns matching incidents for
                // every analysis; for example, 7 yields "AND H.NUM_DOC = 7".
                string filterAnalysisSql = AnalysisID > 0 ? string.Format("AND H.NUM_DOC = {0}", AnalysisID) : "";
                var Sql = new StringBuilder();

                Sql.AppendLine("SELECT H.ProjectName, H.ProjectID, D.AnalysisID, D.NUM_DOC AS AnalysisDetailID, D.Month, D.MonthNumber, D.Year,");
                Sql.AppendLine("I.NUM_DOC, I.IdentificationDate, I.UUID, I.BillingDate, I.CertificationDate, I.CancellationDate, I.Total, I.InvoiceStatus, I.InvoiceType,");
                Sql.AppendLine("I.InvoiceOrigin, I.Incorporated, I.ImportationMessage");
                Sql.AppendLine("FROM HistoricalAnalysis H");
                // The tables are named directly here rather than through HeaderTableName; H.Solved
                // = 0 keeps only unsolved analyses, and the NUM_DOC > 0 conditions drop logically
                // deleted rows at each level.
                Sql.AppendLine("INNER JOIN HistoricalAnalysisDetail D ON D.AnalysisID = H.NUM_DOC AND H.NUM_DOC > 0 AND H.Solved = 0");
                Sql.AppendLine("INNER JOIN AnalysisIncidents I ON I.AnalysisDetailID = D.NUM_DOC AND D.NUM_DOC > 0");
                // The result carries a subset of incident columns and lacks RFCSender, RFCReceiver
                // and Xml, so its rows cannot be passed to the DataRow overload of
                // GetEntityObject.
                Sql.AppendLine("WHERE I.NUM_DOC > 0 AND I.Incorporated = 0 " + filterAnalysisSql + ";");

                return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Sql.ToString(), ConnectionString, 900);
            }
            catch (Exception ex)
            {
                throw new Exception("GetIncidents: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Returns every live incident attached to one analysis detail, or an empty list when none
        /// exist.
        /// </summary>
        public List<CLS_Incidents_Info> GetEntityObjectList(int AnalysisDetailID)
        {
            try
            {
                var detailsList = new List<CLS_Incidents_Info>();

                // Unlike the other lookups, a missing header table yields an empty list instead of
                // an exception.
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                    return detailsList;

                string Sql = string.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND {1} = {2};", HeaderTableName, "AnalysisDetailID", AnalysisDetailID);
                DataTable dtWC = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Sql, ConnectionString, 900);

                if (dtWC.Rows.Count == 0)
                    return detailsList;

                // Each row goes through the DataRow overload, so a row missing any mapped column
                // fails the whole call.
                foreach (DataRow row in dtWC.Rows)
                    detailsList.Add(GetEntityObject(row));

                return detailsList;
            }
            catch (Exception ex)
            {
                throw new Exception("GetEntityObject: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Obtiene un object row y retorna un entity
        /// </summary>
        /// <param name="row"></param>
        public CLS_Incidents_Info GetEntityObject(DataRow row)
        {
            try
            {
                // Rejects a row that has no columns at all; a row that has columns but lacks a
                // named one still fails on the DataRow indexer, which throws ArgumentException.
                if (row.ItemArray.Length == 0)
                    throw new Exception("El row no tiene elementos validos");

                CLS_Incidents_Info Incident = new CLS_Incidents_Info();

                // Each column is copied only when it is not DBNull, so null columns leave the
                // property at its default, such as DateTime.MinValue for dates or 0 for Total.
                if (row["NUM_DOC"] != DBNull.Value)
                    Incident.ID = Convert.ToInt32(row["NUM_DOC"]);
                if (row["AnalysisDetailID"] != DBNull.Value)
                    Incident.AnalysisDetailID = Convert.ToInt32(row["AnalysisDetailID"]);
                if (row["IdentificationDate"] != DBNull.Value)
                    Incident.IdentificationDate = Convert.ToDateTime(row["IdentificationDate"]);
                if (row["UUID"] != DBNull.Value)
                    Incident.UUID = row["UUID"].ToString();
                if (row["RFCSender"] != DBNull.Value)
                    Incident.RFCSender = row["RFCSender"].ToString();
                if (row["RFCReceiver"] != DBNull.Value)
                    Incident.RFCReceiver = row["RFCReceiver"].ToString();
                if (row["BillingDate"] != DBNull.Value)
                    Incident.BillingDate = Convert.ToDateTime(row["BillingDate"]);
                if (row["CertificationDate"] != DBNull.Value)
                    Incident.CertificationDate = Convert.ToDateTime(row["CertificationDate"]);
                if (row["CancellationDate"] != DBNull.Value)
                    Incident.CancellationDate = Convert.ToDateTime(row["CancellationDate"]);
                if (row["Total"] != DBNull.Value)
                    Incident.Total = Convert.ToDouble(row["Total"]);
                // Stored integers are cast straight to the enums without range checks, so an
                // unknown number becomes an enum value with no named member.
                if (row["InvoiceStatus"] != DBNull.Value)
                    Incident.InvoiceStatus = (InvoiceStatus)Convert.ToInt32(row["InvoiceStatus"]);
                if (row["InvoiceType"] != DBNull.Value)
                    Incident.InvoiceType = (SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType)Convert.ToInt32(row["InvoiceType"]);
                if (row["InvoiceOrigin"] != DBNull.Value)
                    Incident.InvoiceOrigin = row["InvoiceOrigin"].ToString();
                if (row["Incorporated"] != DBNull.Value)
                    Incident.Incorporated = Convert.ToBoolean(row["Incorporated"]);
                if (row["Xml"] != DBNull.Value)
                    Incident.Xml = row["Xml"].ToString();
                if (row["ImportationMessage"] != DBNull.Value)
                    Incident.ImportationMessage = row["ImportationMessage"].ToString();

                return Incident;
            }
            catch (Exception ex)
            {
                throw new Exception("GetEntityObject: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Widens the Xml column to nvarchar(max) and returns true once the statement runs.
        /// </summary>
        public bool UpdateColumns()
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                    throw new Exception("No se encontro el book de encabezado " + BookName);

                var Sql = new StringBuilder();
                // nvarchar(max) reports a character_maximum_length of -1, so the condition holds
                // only while the column still has a fixed length, and a second call does nothing.
                Sql.AppendFormat("if exists(select * from information_schema.columns where table_name = '{0}' and column_name = 'Xml' and character_maximum_length > 0)", HeaderTableName);
                Sql.AppendFormat("\talter table [{0}] alter column [Xml] nvarchar(max);", HeaderTableName);

                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Sql.ToString(), ConnectionString, 900);

                return true;
            }
            catch (Exception ex)
            {
                throw new Exception("UpdateColumns: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Determina si existe una incidencia con el UUID indicado
        /// </summary>
        /// <param name="uuid"></param>
        public bool ExistIncidence(string uuid)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                    throw new Exception("No se encontro el book de encabezado " + BookName);

                // A null uuid is treated as an empty string, and single quotes are doubled so the
                // value stays inside the literal; for example, a'b becomes 'a''b'.
                string Sql = "SELECT * FROM " + HeaderTableName + " WHERE NUM_DOC > 0 AND UUID = '" + (uuid ?? "").Replace("'", "''") + "';";
                DataTable dtWC = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Sql, ConnectionString, 900);

                // Any live row with that UUID counts, regardless of which analysis detail it
                // belongs to.
                return dtWC.Rows.Count > 0;
            }
            catch (Exception ex)
            {
                throw new Exception("ExistIncidence: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// For every metadata row issued in the detail's year and month, returns its UUID with
        /// EXIST set to 1 when an incident with the same UUID exists and 0 otherwise.
        /// </summary>
        public DataTable GetAllIncidentsByHistoricMetadata(CLS_AnalysisDetail_Info detail)
        {
            try
            {
                // This looks up the metadata table name on each call, and the method does not
                // check HeaderTableName first.
                string MetadataHeader = MasterDAL.GetHeaderTableName("MetadatosHistoricos");

                var Sql = new StringBuilder();
                // Dropping a leftover #INCIDENTS first keeps the CREATE from failing when a temp
                // table of that name still exists in the same session.
                Sql.AppendLine("IF (OBJECT_ID('TEMPDB.DBO.#INCIDENTS')) IS NOT NULL");
                Sql.AppendLine("\tDROP TABLE #INCIDENTS");
                Sql.AppendLine("");
                Sql.AppendLine("CREATE TABLE #INCIDENTS(UUID VARCHAR(40), EXIST INT)");
                Sql.AppendLine("");
                Sql.AppendLine("INSERT INTO #INCIDENTS(UUID, EXIST)");
                // The join does not filter I.NUM_DOC, so logically deleted incidents still mark a
                // UUID as existing, and several incidents with one UUID give several rows for it.
                Sql.AppendLine("SELECT M.UUID, CASE WHEN I.UUID IS NULL THEN 0 ELSE 1 END FROM " + MetadataHeader + " M LEFT OUTER JOIN " + HeaderTableName + " I");
                // Both sides are forced to the database default collation so the comparison works
                // even when the two tables' UUID columns use different collations.
                Sql.AppendLine("ON M.UUID COLLATE DATABASE_DEFAULT = I.UUID COLLATE DATABASE_DEFAULT");
                // Matches on the calendar year and month of FECHAEMISION; for example, Year 2023
                // and MonthNumber 4 select the rows issued in April of that year.
                Sql.AppendLine(string.Format("WHERE YEAR(M.FECHAEMISION) = {0} AND MONTH(M.FECHAEMISION) = {1} AND M.NUM_DOC > 0", detail.Year, detail.MonthNumber));
                Sql.AppendLine("");
                Sql.AppendLine("SELECT * FROM #INCIDENTS");
                Sql.AppendLine("");
                Sql.AppendLine("DROP TABLE #INCIDENTS");

                return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Sql.ToString(), ConnectionString, 900);
            }
            catch (Exception ex)
            {
                throw new Exception("GetAllIncidentsByHistoricMetadata: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Finds the NUM_DOC of a live incident with the given detail and UUID, quoting the UUID as
        /// ExistIncidence does.
        /// </summary>
        public int GetId(int analysisDetailId, string uuid)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                    throw new Exception("No se encontro el book de encabezado " + BookName);

                var Sql = new StringBuilder();
                Sql.AppendLine("SELECT TOP 1 NUM_DOC FROM " + HeaderTableName + " WHERE ");
                Sql.AppendLine(string.Format("{0} = {1} AND", "AnalysisDetailID", analysisDetailId));
                Sql.AppendLine("UUID = '" + (uuid ?? "").Replace("'", "''") + "' AND");
                Sql.AppendLine("NUM_DOC > 0");

                var value = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(Sql.ToString(), ConnectionString, CommandTimeOut);
                // A null scalar means no row matched and is reported as 0, which no live incident
                // uses because their NUM_DOC is always above zero.
                return value == null ? 0 : Convert.ToInt32(value);
            }
            catch (Exception ex)
            {
                throw new Exception("GetId: " + ex.Message, ex);
            }
        }

        #endregion Selects

        #region Inserts / Updates

        /// <summary>
        /// Guarda un nuevo registro de incidencia
        /// </summary>
        /// <param name="Incident">Incidencia</param>
        public int Insert(CLS_Incidents_Info Incident)
        {
            try
            {
                // Rejects the shared s_nullObject sentinel; a null reference instead fails with
                // NullReferenceException, which the catch wraps.
                if (Incident.IsNullObject)
                    throw new ArgumentNullException("El objeto no debe ser vacio");
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                    throw new Exception("No se encontro el book de encabezado " + BookName);

                // Dates and numbers are converted with ToString under the current culture, and
                // each value is tagged with a field type so the book layer can format it; UUID,
                // RFC and text fields use the constructor without a type.
                var fieldValues = new List<CLS_FieldValues>
                {
                    new CLS_FieldValues("AnalysisDetailID", Incident.AnalysisDetailID.ToString().Trim(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftNumero),
                    new CLS_FieldValues("IdentificationDate", Incident.IdentificationDate.ToString().Trim(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDate),
                    new CLS_FieldValues("UUID", Incident.UUID),
                    new CLS_FieldValues("RFCSender", Incident.RFCSender),
                    new CLS_FieldValues("RFCReceiver", Incident.RFCReceiver),
                    new CLS_FieldValues("BillingDate", Incident.BillingDate.ToString().Trim(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDate),
                    new CLS_FieldValues("Total", Incident.Total.ToString().Trim(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftNumero),
                    new CLS_FieldValues("InvoiceStatus", ((int)Incident.InvoiceStatus).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftNumero),
                    new CLS_FieldValues("InvoiceType", ((int)Incident.InvoiceType).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftNumero),
                    new CLS_FieldValues("InvoiceOrigin", Incident.InvoiceOrigin),
                    new CLS_FieldValues("Incorporated", Incident.Incorporated ? "1" : "0", LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftBit),
                    new CLS_FieldValues("Xml", Incident.Xml),
                    new CLS_FieldValues("ImportationMessage", Incident.ImportationMessage)
                };

                // DateTime.MinValue means no date was set, so the column is left out of the
                // insert; IdentificationDate and BillingDate are always sent, even when unset.
                if (Incident.CertificationDate != DateTime.MinValue)
                    fieldValues.Add(new CLS_FieldValues("CertificationDate", Incident.CertificationDate.ToString().Trim(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDate));

                if (Incident.CancellationDate != DateTime.MinValue)
                    fieldValues.Add(new CLS_FieldValues("CancellationDate", Incident.CancellationDate.ToString().Trim(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDate));

                return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, fieldValues, null, ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception("Insert: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Actualiza un registro de incidencia
        /// </summary>
        /// <param name="Incident">Incidencia</param>
        public int Update(CLS_Incidents_Info Incident)
        {
            try
            {
                if (Incident.IsNullObject)
                    throw new ArgumentNullException("El objeto no debe ser vacio");
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                    throw new Exception("No se encontro el book de encabezado " + BookName);

                // Builds the same column list as Insert so both paths write the same fields.
                var fieldValues = new List<CLS_FieldValues>
                {
                    new CLS_FieldValues("AnalysisDetailID", Incident.AnalysisDetailID.ToString().Trim(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftNumero),
                    new CLS_FieldValues("IdentificationDate", Incident.IdentificationDate.ToString().Trim(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDate),
                    new CLS_FieldValues("UUID", Incident.UUID),
                    new CLS_FieldValues("RFCSender", Incident.RFCSender),
                    new CLS_FieldValues("RFCReceiver", Incident.RFCReceiver),
                    new CLS_FieldValues("BillingDate", Incident.BillingDate.ToString().Trim(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDate),
                    new CLS_FieldValues("Total", Incident.Total.ToString().Trim(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftNumero),
                    new CLS_FieldValues("InvoiceStatus", ((int)Incident.InvoiceStatus).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftNumero),
                    new CLS_FieldValues("InvoiceType", ((int)Incident.InvoiceType).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftNumero),
                    new CLS_FieldValues("InvoiceOrigin", Incident.InvoiceOrigin),
                    new CLS_FieldValues("Incorporated", (Incident.Incorporated ? 1 : 0).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftBit),
                    new CLS_FieldValues("Xml", Incident.Xml),
                    new CLS_FieldValues("ImportationMessage", Incident.ImportationMessage)
                };

                // An unset certification or cancellation date leaves that column out of the update
                // field list.
                if (Incident.CertificationDate != DateTime.MinValue)
                    fieldValues.Add(new CLS_FieldValues("CertificationDate", Incident.CertificationDate.ToString().Trim(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDate));

                if (Incident.CancellationDate != DateTime.MinValue)
                    fieldValues.Add(new CLS_FieldValues("CancellationDate", Incident.CancellationDate.ToString().Trim(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDate));

                // Incident.ID selects the row to update, so it must hold the NUM_DOC read from the
                // database.
                return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, fieldValues, null, Incident.ID, ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception("Update: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Elimina lógicamente un registro de incidencia
        /// </summary>
        /// <param name="Id">Id de la incidencia</param>
        public int Delete(int Id)
        {
            try
            {
                var Sql = new StringBuilder();
                // Logical delete: multiplying by -1 turns NUM_DOC 15 into -15, which every NUM_DOC
                // > 0 filter here then skips; this method does not check HeaderTableName first.
                Sql.AppendLine(string.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}", HeaderTableName, Id));
                Sql.AppendLine("SELECT @@RowCount");

                return Convert.ToInt32(LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(Sql.ToString(), ConnectionString, 900));
            }
            catch (Exception ex)
            {
                throw new Exception("Delete: " + ex.Message, ex);
            }
        }

        #endregion Inserts / Updates

        #endregion Functions

        #region Variables

        /// <summary>
        /// Public and writable; it is set once by the constructor, and most methods refuse to run
        /// while it is empty.
        /// </summary>
        public string HeaderTableName = string.Empty;
        private string DetailTableName = string.Empty;
        /// <summary>
        /// A single sentinel instance shared by all instances of this class and returned when an Id
        /// lookup finds nothing.
        /// </summary>
        private static CLS_Incidents_Info s_nullObject = new CLS_Incidents_Info() { IsNullObject = true };

        #endregion Variables
    }
}
