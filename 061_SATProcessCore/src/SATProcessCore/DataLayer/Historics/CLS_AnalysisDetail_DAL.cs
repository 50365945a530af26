/*
 * Reads and writes rows of the "HistoricalAnalysisDetail" book, whose physical table name is
 * looked up once in the constructor. Rows become CLS_AnalysisDetail_Info objects through
 * GetEntityObjectHeader, and GetEntityObject adds each row's incidents through a CLS_Incidents_DAL
 * built on the same connection string. GetAnalysisDetailWithoutIncidents only counts the incidents
 * in SQL instead of loading them. Insert and Update build the same list of field values and hand
 * it to the book helpers. Delete negates NUM_DOC, and every read filters on NUM_DOC > 0, so
 * deleted rows drop out of all reads.
 */
#region Imports

using LORVAVEX.MINETRA.CoreFoundation.Common;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using SATProcessCore.EntityObjects.Enums.Historics;
using SATProcessCore.EntityObjects.Historics;
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using FieldType = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType;

#endregion

namespace SATProcessCore.DataLayer.Historics
{
    /// <summary>
    /// Data access for analysis detail rows. Every read and write uses the table name resolved at
    /// construction, and all errors are rethrown wrapped with a prefix naming the method.
    /// </summary>
    public class CLS_AnalysisDetail_DAL
    {
        #region Declarations

        /// <summary>
        /// Used only in the constructor, to turn BookName into the physical header table name.
        /// </summary>
        private CLS_MAESTRA MasterDAL;
        /// <summary>
        /// Loads the incidents of each detail and supplies its own HeaderTableName to the
        /// incident-count subquery.
        /// </summary>
        private CLS_Incidents_DAL IncidentsDAL;

        /// <summary>
        /// Book key used both to resolve HeaderTableName and as the target of InsertinBook and
        /// UpdateinBook.
        /// </summary>
        public const String BookName = "HistoricalAnalysisDetail";

        /// <summary>
        /// One shared instance that GetEntityObject(int) returns whenever no row matches. Callers
        /// should test IsNullObject rather than null. Every caller gets this same object, so
        /// changing its properties changes what later misses return.
        /// </summary>
        private static CLS_AnalysisDetail_Info s_nullObject = new CLS_AnalysisDetail_Info() { IsNullObject = true };
        /// <summary>
        /// Empty until the constructor resolves it. Every method except Delete throws when it is
        /// still blank.
        /// </summary>
        private String HeaderTableName = String.Empty;
        /// <summary>
        /// Timeout passed only by GetId. The other queries pass 900 directly.
        /// </summary>
        private const int CommandTimeOut = 999;

        #endregion

        #region Constructor

        /// <summary>
        /// Set by the constructor. Reassigning it later affects this class's own queries only. The
        /// helper objects built in the constructor and HeaderTableName keep what they received.
        /// </summary>
        public string ConnectionString { get; set; }

        /// <summary>
        /// A null, empty or whitespace argument falls back to CONFIG.SystemConnectionString. The
        /// helper objects must be created before the table-name lookup, because that lookup goes
        /// through MasterDAL.
        /// </summary>
        public CLS_AnalysisDetail_DAL(string ConnectionString = "")
        {
            this.ConnectionString = String.IsNullOrWhiteSpace(ConnectionString) ? CONFIG.SystemConnectionString : ConnectionString;

            MasterDAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
            IncidentsDAL = new CLS_Incidents_DAL(this.ConnectionString);

            HeaderTableName = MasterDAL.GetHeaderTableName(CLS_AnalysisDetail_DAL.BookName);
        }

        #endregion

        #region Reading methods

        /// <summary>
        /// Loads one detail by its NUM_DOC, together with its incidents. A missing or deleted row
        /// returns the shared null object instead of null.
        /// </summary>
        public CLS_AnalysisDetail_Info GetEntityObject(int ID)
        {
            try
            {
                if (String.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado HistoricalAnalysisDetail");
                }

                // The NUM_DOC > 0 clause excludes rows hidden by Delete. For example, after
                // Delete(42) the row holds -42, so ID 42 no longer matches. ID is an int, so only
                // a number is formatted into the SQL text.
                DataTable InfoDT = SqlHelper.ExecuteDatatable(String.Format("SELECT * " +
                                                                            "FROM {0} " +
                                                                            "WHERE NUM_DOC > 0 " +
                                                                                "AND NUM_DOC = {1}", HeaderTableName, ID),
                                                             ConnectionString, 900);

                if (InfoDT.Rows.Count > 0)
                {
                    return GetEntityObject(InfoDT.Rows[0]);
                }

                return s_nullObject;
            }
            catch (Exception exGet)
            {
                throw new Exception("GetAnalysisDetail: " + exGet.Message, exGet);
            }
        }

        /// <summary>
        /// Returns every non-deleted detail whose AnalysisID matches, or an empty list when none
        /// match. Unless excludeIncidents is true, each row triggers a separate incidents query
        /// through GetEntityObject.
        /// </summary>
        public List<CLS_AnalysisDetail_Info> GetEntityObjectList(int AnalysisID, bool excludeIncidents = false)
        {
            try
            {
                List<CLS_AnalysisDetail_Info> List = new List<CLS_AnalysisDetail_Info>();

                if (String.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de detalle HistoricalAnalysisDetail");
                }

                // The column name is passed as a format argument, so the WHERE clause reads
                // "AnalysisID = <value>".
                DataTable InfoDT = SqlHelper.ExecuteDatatable(String.Format("SELECT * " +
                                                                            "FROM {0} " +
                                                                            "WHERE NUM_DOC > 0 " +
                                                                                "AND {1} = {2}", HeaderTableName, "AnalysisID", AnalysisID),
                                                             ConnectionString, 900);

                if (InfoDT.Rows.Count == 0)
                {
                    return List;
                }


                foreach (DataRow row in InfoDT.Rows)
                {
                    List.Add(GetEntityObject(row, excludeIncidents));
                }

                return List;
            }
            catch (Exception exGet)
            {
                throw new Exception("GetAnalysisDetail: " + exGet.Message, exGet);
            }
        }

        //Obtiene los detalles de la conciliación con el total de incidentes, sin cargar los incidentes
        public List<CLS_AnalysisDetail_Info> GetAnalysisDetailWithoutIncidents(int AnalysisID)
        {
            try
            {
                if (String.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de detalle HistoricalAnalysisDetail");
                }

                StringBuilder SQL = new StringBuilder();
                // Correlated subquery that counts, for each detail H, the incident rows whose
                // AnalysisDetailID equals H.NUM_DOC. It skips incidents with a non-positive
                // NUM_DOC, so deleted incidents are not counted. It uses the incidents table name
                // resolved by IncidentsDAL.
                SQL.AppendFormat("SELECT (SELECT COUNT(I.NUM_DOC ) FROM {0} I WHERE I.NUM_DOC > 0 AND I.AnalysisDetailID = H.NUM_DOC) AS TotalIncidents, H.* ", IncidentsDAL.HeaderTableName);
                SQL.AppendFormat("FROM {0} H ", HeaderTableName);
                SQL.AppendFormat("WHERE H.NUM_DOC > 0 AND H.{0} = {1}", "AnalysisID", AnalysisID);

                DataTable InfoDT = SqlHelper.ExecuteDatatable(SQL.ToString(), ConnectionString, 900);

                List<CLS_AnalysisDetail_Info> List = new List<CLS_AnalysisDetail_Info>();

                // The extra null test guards the ExecuteDatatable result before Rows is read. Both
                // cases give an empty list.
                if (InfoDT == null || InfoDT.Rows.Count == 0)
                {
                    return List;
                }

                foreach (DataRow row in InfoDT.Rows)
                {
                    CLS_AnalysisDetail_Info analysisDetail = GetEntityObjectHeader(row);
                    if (analysisDetail != null)
                    {
                        // TotalIncidents is only assigned when the column is not DBNull. Otherwise
                        // the property keeps whatever value the new object starts with.
                        if (row["TotalIncidents"] != DBNull.Value)
                        {
                            analysisDetail.TotalIncidents = Convert.ToInt32(row["TotalIncidents"]);
                        }
                        List.Add(analysisDetail);
                    }
                }

                return List;
            }
            catch (Exception exGet)
            {
                throw new Exception("GetAnalysisDetail: " + exGet.Message, exGet);
            }
        }

        /// <summary>
        /// Maps one row through GetEntityObjectHeader and then attaches its incidents. Incidents
        /// are loaded only when the mapped ID is positive and excludeIncidents is false. A row with
        /// a NULL NUM_DOC therefore never queries incidents.
        /// </summary>
        public CLS_AnalysisDetail_Info GetEntityObject(DataRow row, bool excludeIncidents = false)
        {
            try
            {
                // A row with no columns is rejected before any column is read.
                if (row.ItemArray.Length == 0)
                {
                    throw new Exception("El row no tiene elementos validos");
                }

                CLS_AnalysisDetail_Info AnalysisDetail = GetEntityObjectHeader(row);

                if (AnalysisDetail != null && AnalysisDetail.ID > 0 && !excludeIncidents)
                {
                    //Obtenemos los incidentes
                    AnalysisDetail.Incidents = IncidentsDAL.GetEntityObjectList(AnalysisDetail.ID);
                }
                return AnalysisDetail;
            }
            catch (Exception e)
            {
                throw new Exception("GetAnalysisDetailEntityObject: " + e.Message, e);
            }
        }

        /// <summary>
        /// Copies each column into the new object only when it is not DBNull, so NULL columns leave
        /// the object's initial values in place. The row must contain every column named here.
        /// Reading an absent column throws, and the exception is wrapped with this method's prefix.
        /// </summary>
        public CLS_AnalysisDetail_Info GetEntityObjectHeader(DataRow row)
        {
            try
            {
                CLS_AnalysisDetail_Info AnalysisDetail = new CLS_AnalysisDetail_Info();

                if (row.ItemArray.Length == 0)
                {
                    throw new Exception("El row no tiene elementos validos");
                }

                if (row["NUM_DOC"] != DBNull.Value)
                {
                    AnalysisDetail.ID = Convert.ToInt32(row["NUM_DOC"]);
                }

                if (row["AnalysisID"] != DBNull.Value)
                {
                    AnalysisDetail.AnalysisID = Convert.ToInt32(row["AnalysisID"]);
                }

                if (row["StartDate"] != DBNull.Value)
                {
                    AnalysisDetail.StartDate = Convert.ToDateTime(row["StartDate"]);
                }

                if (row["EndDate"] != DBNull.Value)
                {
                    AnalysisDetail.EndDate = Convert.ToDateTime(row["EndDate"]);
                }

                if (row["Metadata"] != DBNull.Value)
                {
                    AnalysisDetail.Metadata = Convert.ToInt32(row["Metadata"]);
                }

                if (row["Invoice"] != DBNull.Value)
                {
                    // The column is named Invoice, but it fills the Invoices property. Insert and
                    // Update write it back under the same column name.
                    AnalysisDetail.Invoices = Convert.ToInt32(row["Invoice"]);
                }

                if (row["Result"] != DBNull.Value)
                {
                    AnalysisDetail.Result = row["Result"].ToString();
                }

                if (row["WhoSolved"] != DBNull.Value)
                {
                    AnalysisDetail.WhoSolved = row["WhoSolved"].ToString();
                }

                if (row["Solved"] != DBNull.Value)
                {
                    AnalysisDetail.Solved = Convert.ToBoolean(row["Solved"]);
                }

                if (row["Year"] != DBNull.Value)
                {
                    AnalysisDetail.Year = Convert.ToInt32(row["Year"]);
                }

                if (row["Month"] != DBNull.Value)
                {
                    AnalysisDetail.Month = row["Month"].ToString();
                }

                if (row["MonthNumber"] != DBNull.Value)
                {
                    AnalysisDetail.MonthNumber = Convert.ToInt32(row["MonthNumber"]);
                }

                if (row["DifferencesInEmited"] != DBNull.Value)
                {
                    AnalysisDetail.DifferencesInEmited = Convert.ToBoolean(row["DifferencesInEmited"]);
                }

                if (row["DifferencesInReceived"] != DBNull.Value)
                {
                    AnalysisDetail.DifferencesInReceived = Convert.ToBoolean(row["DifferencesInReceived"]);
                }

                if (row["Step"] != DBNull.Value)
                {
                    // Stored as an integer and cast straight to eHistoricStep. Insert and Update
                    // write it back as the enum's integer value.
                    AnalysisDetail.Step = (eHistoricStep)Convert.ToInt32(row["Step"]);
                }

                if (row["DownloadedMetadata"] != DBNull.Value)
                {
                    AnalysisDetail.DownloadedMetadata = Convert.ToBoolean(row["DownloadedMetadata"]);
                }

                if (row["Downloaded"] != DBNull.Value)
                {
                    AnalysisDetail.Downloaded = Convert.ToBoolean(row["Downloaded"]);
                }

                if (row["Updated"] != DBNull.Value)
                {
                    AnalysisDetail.Updated = Convert.ToBoolean(row["Updated"]);
                }

                return AnalysisDetail;
            }
            catch (Exception e)
            {
                throw new Exception("GetEntityObjectHeader: " + e.Message, e);
            }
        }

        /// <summary>
        /// Finds the NUM_DOC of the detail for one year, month number and analysis, or returns 0
        /// when none exists. For example, month 5 and analysisId 7 produce the lines "MonthNumber =
        /// 5 AND", "AnalysisID = 7 AND" and "NUM_DOC &gt; 0".
        /// </summary>
        public int GetId(int year, int month, int analysisId)
        {
            try
            {
                if (String.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado HistoricalAnalysisDetail");
                }

                StringBuilder SQL = new StringBuilder();
                // AppendLine puts each condition on its own line. Each format call ends its
                // condition with AND, so the fixed NUM_DOC > 0 condition must come last to close
                // the clause.
                SQL.AppendLine("SELECT TOP 1 NUM_DOC FROM " + HeaderTableName + " WHERE " );
                SQL.AppendLine(string.Format("{0} = {1} AND", new object[]
                {
                    "Year",
                    year
                }));
                SQL.AppendLine(string.Format("{0} = {1} AND", new object[]
                {
                    "MonthNumber",
                    month
                }));
                SQL.AppendLine(string.Format("{0} = {1} AND", new object[]
                {
                    "AnalysisID",
                    analysisId
                }));
                SQL.AppendLine("NUM_DOC > 0");

                var id = SqlHelper.ExecuteScalar(SQL.ToString(), ConnectionString, CommandTimeOut);
                // A null scalar, meaning no matching row, is mapped to 0. Callers can therefore
                // treat 0 as not found, because real IDs pass the NUM_DOC > 0 filter.
                return id == null ? 0 : Convert.ToInt32(id);
            }
            catch (Exception ex)
            {
                throw new Exception("GetId: " + ex.Message, ex);
            }
        }

        #endregion

        #region Create/Update methods

        /// <summary>
        /// Writes a new detail through Functions.InsertinBook and returns that call's result. The
        /// shared null object, or any object flagged IsNullObject, is rejected first.
        /// </summary>
        public int Insert(CLS_AnalysisDetail_Info AnalysisDetail)
        {
            try
            {
                if (AnalysisDetail.IsNullObject)
                {
                    throw new ArgumentNullException("El objeto no debe ser vacio");
                }

                if (String.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de detalle HistoricalAnalysisDetail");
                }

                //Campos
                List<CLS_FieldValues> fieldValueList = new List<CLS_FieldValues>();

                //Campos con valor
                fieldValueList.Add(new CLS_FieldValues("AnalysisID", AnalysisDetail.AnalysisID.ToString().Trim(), FieldType._Numerico));
                // Numbers and booleans are passed as their ToString text, tagged with a FieldType
                // so the book helper can interpret the text. Booleans give "True" or "False".
                fieldValueList.Add(new CLS_FieldValues("Metadata", AnalysisDetail.Metadata.ToString().Trim(), FieldType._Numerico));
                fieldValueList.Add(new CLS_FieldValues("Invoice", AnalysisDetail.Invoices.ToString().Trim(), FieldType._Numerico));
                // Result is passed as-is, and WhoSolved is trimmed only when it is not null.
                // Month, two lines below, is trimmed without a null check, so a null Month makes
                // Insert throw.
                fieldValueList.Add(new CLS_FieldValues("Result", AnalysisDetail.Result, FieldType._Texto));
                fieldValueList.Add(new CLS_FieldValues("WhoSolved", AnalysisDetail.WhoSolved?.Trim(), FieldType._Texto));
                fieldValueList.Add(new CLS_FieldValues("Solved", AnalysisDetail.Solved.ToString().Trim(), FieldType._TrueOrFalse));
                fieldValueList.Add(new CLS_FieldValues("Year", AnalysisDetail.Year.ToString().Trim(), FieldType._Numerico));
                fieldValueList.Add(new CLS_FieldValues("Month", AnalysisDetail.Month.Trim(), FieldType._Texto));
                fieldValueList.Add(new CLS_FieldValues("MonthNumber", AnalysisDetail.MonthNumber.ToString().Trim(), FieldType._Numerico));
                fieldValueList.Add(new CLS_FieldValues("DifferencesInEmited", AnalysisDetail.DifferencesInEmited.ToString().Trim(), FieldType._TrueOrFalse));
                fieldValueList.Add(new CLS_FieldValues("DifferencesInReceived", AnalysisDetail.DifferencesInReceived.ToString().Trim(), FieldType._TrueOrFalse));
                fieldValueList.Add(new CLS_FieldValues("Step", ((int)AnalysisDetail.Step).ToString(), FieldType._Numerico));
                fieldValueList.Add(new CLS_FieldValues("DownloadedMetadata", AnalysisDetail.DownloadedMetadata.ToString().Trim(), FieldType._TrueOrFalse));
                fieldValueList.Add(new CLS_FieldValues("Downloaded", AnalysisDetail.Downloaded.ToString().Trim(), FieldType._TrueOrFalse));
                fieldValueList.Add(new CLS_FieldValues("Updated", AnalysisDetail.Updated.ToString().Trim(), FieldType._TrueOrFalse));

                //Campos nuevos que admiten nulos
                if (AnalysisDetail.StartDate != DateTime.MinValue)
                {
                    // Dates are sent only when they differ from DateTime.MinValue, so an unset
                    // StartDate or EndDate is simply left out of the field list.
                    fieldValueList.Add(new CLS_FieldValues("StartDate", AnalysisDetail.StartDate.ToString().Trim(), FieldType._Fecha));
                }

                if (AnalysisDetail.EndDate != DateTime.MinValue)
                {
                    fieldValueList.Add(new CLS_FieldValues("EndDate", AnalysisDetail.EndDate.ToString().Trim(), FieldType._Fecha));
                }

                return Functions.InsertinBook(BookName, fieldValueList, null, ConnectionString);
            }
            catch (Exception e)
            {
                throw new Exception("Insert: " + e.Message, e);
            }
        }

        /// <summary>
        /// Rewrites the row identified by AnalysisDetail.ID through Functions.UpdateinBook and
        /// returns that call's result. The field list matches Insert's one for one, so a column
        /// added to either method must be added to both.
        /// </summary>
        public int Update(CLS_AnalysisDetail_Info AnalysisDetail)
        {
            try
            {
                if (AnalysisDetail.IsNullObject)
                {
                    throw new ArgumentNullException("El objeto no debe ser vacio");
                }

                if (String.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de detalle HistoricalAnalysisDetail");
                }

                //Campos
                List<CLS_FieldValues> fieldValueList = new List<CLS_FieldValues>();

                //Campos con valor
                fieldValueList.Add(new CLS_FieldValues("AnalysisID", AnalysisDetail.AnalysisID.ToString().Trim(), FieldType._Numerico));
                fieldValueList.Add(new CLS_FieldValues("Metadata", AnalysisDetail.Metadata.ToString().Trim(), FieldType._Numerico));
                fieldValueList.Add(new CLS_FieldValues("Invoice", AnalysisDetail.Invoices.ToString().Trim(), FieldType._Numerico));
                fieldValueList.Add(new CLS_FieldValues("Result", AnalysisDetail.Result, FieldType._Texto));
                // Same null handling as Insert. WhoSolved may be null, but a null Month throws and
                // the exception is wrapped with the Update prefix.
                fieldValueList.Add(new CLS_FieldValues("WhoSolved", AnalysisDetail.WhoSolved?.Trim(), FieldType._Texto));
                fieldValueList.Add(new CLS_FieldValues("Solved", AnalysisDetail.Solved.ToString().Trim(), FieldType._TrueOrFalse));
                fieldValueList.Add(new CLS_FieldValues("Year", AnalysisDetail.Year.ToString().Trim(), FieldType._Numerico));
                fieldValueList.Add(new CLS_FieldValues("Month", AnalysisDetail.Month.Trim(), FieldType._Texto));
                fieldValueList.Add(new CLS_FieldValues("MonthNumber", AnalysisDetail.MonthNumber.ToString().Trim(), FieldType._Numerico));
                fieldValueList.Add(new CLS_FieldValues("DifferencesInEmited", AnalysisDetail.DifferencesInEmited.ToString().Trim(), FieldType._TrueOrFalse));
                fieldValueList.Add(new CLS_FieldValues("DifferencesInReceived", AnalysisDetail.DifferencesInReceived.ToString().Trim(), FieldType._TrueOrFalse));
                fieldValueList.Add(new CLS_FieldValues("Step", ((int)AnalysisDetail.Step).ToString(), FieldType._Numerico));
                fieldValueList.Add(new CLS_FieldValues("DownloadedMetadata", AnalysisDetail.DownloadedMetadata.ToString().Trim(), FieldType._TrueOrFalse));
                fieldValueList.Add(new CLS_FieldValues("Downloaded", AnalysisDetail.Downloaded.ToString().Trim(), FieldType._TrueOrFalse));
                fieldValueList.Add(new CLS_FieldValues("Updated", AnalysisDetail.Updated.ToString().Trim(), FieldType._TrueOrFalse));

                //Campos nuevos que admiten nulos
                if (AnalysisDetail.StartDate != DateTime.MinValue)
                {
                    // An unset date (MinValue) is not sent at all, so an update never writes
                    // MinValue into these columns.
                    fieldValueList.Add(new CLS_FieldValues("StartDate", AnalysisDetail.StartDate.ToString().Trim(), FieldType._Fecha));
                }

                if (AnalysisDetail.EndDate != DateTime.MinValue)
                {
                    fieldValueList.Add(new CLS_FieldValues("EndDate", AnalysisDetail.EndDate.ToString().Trim(), FieldType._Fecha));
                }

                return Functions.UpdateinBook(BookName, fieldValueList, null, AnalysisDetail.ID, ConnectionString);
            }
            catch (Exception e)
            {
                throw new Exception("Update: " + e.Message, e);
            }
        }

        /// <summary>
        /// Hides a row by negating its NUM_DOC instead of removing it, which removes it from every
        /// NUM_DOC &gt; 0 query in this class. A second call with the same positive ID matches
        /// nothing, because the row now holds the negative value.
        /// </summary>
        public int Delete(int ID)
        {
            try
            {
                StringBuilder SQL = new StringBuilder();

                // For example, ID 42 becomes -42. The batch then appends SELECT @@RowCount after
                // the UPDATE.
                SQL.AppendLine(String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 " +
                                             "WHERE NUM_DOC = {1}", HeaderTableName, ID));
                SQL.AppendLine("SELECT @@RowCount");

                // The value returned by SqlHelper.ExecuteNonQuery is converted to int and passed
                // back to the caller.
                return Convert.ToInt32(SqlHelper.ExecuteNonQuery(SQL.ToString(), ConnectionString, 900));
            }
            catch (Exception e)
            {
                throw new Exception("Delete: " + e.Message, e);
            }
        }

        #endregion
    }
}
