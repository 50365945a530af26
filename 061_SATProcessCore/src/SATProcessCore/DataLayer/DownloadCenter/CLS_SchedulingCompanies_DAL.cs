/*
 * Reads and writes the rows of the SchedulingCompanies book, one row per company attached to a
 * scheduling document, with its status, start and end dates, result and information. The
 * constructor resolves the book's header table once through CLS_MAESTRA, and every later query is
 * built against that stored name. Reads and status or date updates run SQL through SqlHelper,
 * while Insert and Update pass field lists to Functions by book name. Rows become
 * CLS_SchedulingCompanies_Info through GetEntityObject(DataRow). Reads and updates match only
 * NUM_DOC > 0, which is how LogicallyDelete hides a row by negating its NUM_DOC.
 */
using Microsoft.Win32.TaskScheduler;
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
using System.Text;
using System.Windows.Forms;

namespace SATProcessCore.DataLayer.DownloadCenter
{
    /// <summary>
    /// Each instance is bound for its lifetime to the connection string and header table name fixed
    /// in the constructor. ConnectionString has a public setter, but assigning it later does not
    /// re-resolve HeaderTableName or change the connection string already given to MasterDAL.
    /// </summary>
    public class CLS_SchedulingCompanies_DAL
    {
        /// <summary>
        /// Nombre del book
        /// </summary>
        public const string BookName = "SchedulingCompanies";

        /// <summary>
        /// Obtiene o establece la cadena de conexión de la BD a interactuar
        /// </summary>
        public string ConnectionString { get; set; }

        /// <summary>
        /// Nombre de la tabla del encabezado
        /// </summary>
        private string HeaderTableName = string.Empty;

        /// <summary>
        /// Maestra de acceso a datos
        /// </summary>
        private CLS_MAESTRA MasterDAL;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="ConnectionString">Cadena de conexión de la bd a interactuar</param>
        public CLS_SchedulingCompanies_DAL(string ConnectionString = "")
        {
            // A null or empty argument, including the default "", falls back to the system
            // connection string from CONFIG. A non-empty one is used as given.
            if (!string.IsNullOrEmpty(ConnectionString))
            {
                this.ConnectionString = ConnectionString;
            }
            else { this.ConnectionString = CONFIG.SystemConnectionString; }

            this.MasterDAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
            // The table name is looked up once here. If the book cannot be resolved and the name
            // comes back empty or whitespace, the construction still succeeds, and the guarded
            // methods throw when they are called.
            this.HeaderTableName = MasterDAL.GetHeaderTableName(BookName);
        }

        public List<CLS_SchedulingCompanies_Info> GetEntityObjects()
        {
            var Response = new List<CLS_SchedulingCompanies_Info>();
            try
            {
                // This guard is repeated in every query method and in Insert and Update. It turns
                // a missing book into a clear error instead of malformed SQL.
                // GetEntityObject(DataRow), LogicallyDelete and Delete do not run this guard.
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingCompanies");
                }

                // The NUM_DOC > 0 filter leaves out rows that LogicallyDelete has negated, so
                // logically deleted records never appear here.
                var dataTable = SqlHelper.ExecuteDatatable($"SELECT * FROM {HeaderTableName} WHERE NUM_DOC > 0;", ConnectionString);
                // With no rows, the caller gets an empty list, not null.
                if (dataTable == null || dataTable.Rows.Count <= 0) { return Response; }

                foreach (DataRow row in dataTable.Rows)
                {
                    // A failing row aborts the whole list. Its error arrives with both prefixes
                    // chained, for example "GetEntityObjects: GetEntityObject: El row no tiene
                    // elementos validos".
                    Response.Add(GetEntityObject(row));
                }

                return Response;
            }
            catch (Exception ex)
            {
                // Each method wraps any exception with its own name prefix and keeps the original
                // as InnerException, so callers can read the path of the failure from the message.
                throw new Exception("GetEntityObjects: " + ex.Message, ex);
            }
        }

        public CLS_SchedulingCompanies_Info GetEntityObject(int Id)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingCompanies");
                }

                // An Id of zero or less never matches because of the NUM_DOC > 0 condition. So
                // asking for a logically deleted record, for example Id -42, returns null.
                var dataTable = SqlHelper.ExecuteDatatable($"SELECT * FROM {HeaderTableName} WHERE NUM_DOC > 0 AND NUM_DOC = {Id};", ConnectionString);
                if (dataTable.Rows.Count > 0)
                {
                    return GetEntityObject(dataTable.Rows[0]);
                }
                else
                {
                    // A missing record is reported as null, not as an exception, so callers must
                    // check the result.
                    return null;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("GetEntityObject: " + ex.Message, ex);
            }
        }

        public CLS_SchedulingCompanies_Info GetEntityObject(int SchedulingDocumentId, int CompanyId)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingCompanies");
                }

                // Looks the record up by its document and company pair. If several rows share that
                // pair, only the first row returned by the database is mapped.
                var dataTable = SqlHelper.ExecuteDatatable($"SELECT * FROM {HeaderTableName} WHERE NUM_DOC > 0 AND SchedulingDocumentId = {SchedulingDocumentId} AND  CompanyId = {CompanyId};", ConnectionString);
                if (dataTable.Rows.Count > 0)
                {
                    return GetEntityObject(dataTable.Rows[0]);
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("GetEntityObject: " + ex.Message, ex);
            }
        }

        public int UpdateStatus(int Id, eStatus Status)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingCompanies");
                }

                // The enum is written as its integer value. The method returns SqlHelper's result
                // for the statement, and no matching row, including a logically deleted one, does
                // not raise an error.
                return SqlHelper.ExecuteNonQuery($"UPDATE {HeaderTableName} SET Status = {Convert.ToInt32(Status)} WHERE NUM_DOC > 0 AND NUM_DOC = {Id};", ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception("UpdateStatus: " + ex.Message, ex);
            }
        }

        public int UpdateStatusAndStartDate(int Id, eStatus Status, DateTime StartDate)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingCompanies");
                }

                // The date is formatted with a fixed pattern: four-digit year, month, day, then
                // 24-hour time to the second. Status and StartDate change in one statement, so a
                // reader never sees one without the other.
                return SqlHelper.ExecuteNonQuery($"UPDATE {HeaderTableName} SET Status = {Convert.ToInt32(Status)}, StartDate='{StartDate.ToString("yyyy-MM-dd HH:mm:ss")}' WHERE NUM_DOC > 0 AND NUM_DOC = {Id};", ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception("UpdateStatusAndStartDate: " + ex.Message, ex);
            }
        }

        public int UpdateStartDate(int Id, DateTime StartDate)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingCompanies");
                }

                // Only StartDate changes here, and Status keeps its stored value.
                return SqlHelper.ExecuteNonQuery($"UPDATE {HeaderTableName} SET StartDate='{StartDate.ToString("yyyy-MM-dd HH:mm:ss")}' WHERE NUM_DOC > 0 AND NUM_DOC = {Id};", ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception("UpdateStartDate: " + ex.Message, ex);
            }
        }

        public List<CLS_SchedulingCompanies_Info> GetSchedulingCompaniesBySchedulingDocumentId(int SchedulingDocumentId)
        {
            var Response = new List<CLS_SchedulingCompanies_Info>();
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingCompanies");
                }

                // Returns every live company row of one scheduling document as entities. An
                // unknown document yields an empty list.
                var dataTable = SqlHelper.ExecuteDatatable($"SELECT * FROM {HeaderTableName} WHERE NUM_DOC > 0 AND  SchedulingDocumentId = {SchedulingDocumentId};", ConnectionString);
                if (dataTable == null || dataTable.Rows.Count <= 0) { return Response; }

                foreach (DataRow row in dataTable.Rows)
                {
                    Response.Add(GetEntityObject(row));
                }

                return Response;
            }
            catch (Exception ex)
            {
                throw new Exception("GetDocumentSchedulingByCurrentDate: " + ex.Message, ex);
            }
        }

        public DataTable GetSchedulingCompanies(int SchedulingDocumentId)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingCompanies");
                }

                StringBuilder Query = new StringBuilder();
                // Returns a raw DataTable, not entities, with an extra StatusTxt column. Status 0,
                // 1 and 2 map to the three Spanish labels, and any other value, such as an unnamed
                // eStatus cast from the database, shows as 'Error'.
                Query.Append("SELECT *,");
                Query.Append("CASE");
                Query.Append("  WHEN [STATUS]  = 0 THEN 'Por iniciar'");
                Query.Append("  WHEN [STATUS]  = 1 THEN 'En proceso'");
                Query.Append("  WHEN [STATUS]  = 2 THEN 'Finalizado'");
                Query.Append("  ELSE 'Error'");
                Query.Append("END AS [StatusTxt]");
                // The pieces are appended without separating spaces, for example "'Error'END AS
                // [StatusTxt]FROM". Tokens are separated only by quotes, brackets and leading
                // spaces, so any new piece must bring its own spacing.
                Query.AppendFormat("FROM {0} ", HeaderTableName);
                Query.AppendFormat("WHERE NUM_DOC > 0 AND SchedulingDocumentId = {0};", SchedulingDocumentId);

                return SqlHelper.ExecuteDatatable(Query.ToString(), ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception("GetSchedulingCompanies: " + ex.Message, ex);
            }
        }

        public DataTable GetSchedulingCompaniesById(int SchedulingDocumentId, int CompanyId)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingCompanies");
                }

                StringBuilder Query = new StringBuilder();
                Query.Append("SELECT *,");
                Query.Append("CASE");
                Query.Append("  WHEN [STATUS]  = 0 THEN 'Por iniciar'");
                Query.Append("  WHEN [STATUS]  = 1 THEN 'En proceso'");
                Query.Append("  WHEN [STATUS]  = 2 THEN 'Finalizado'");
                Query.Append("  ELSE 'Error'");
                Query.Append("END AS [StatusTxt]");
                Query.AppendFormat("FROM {0} ", HeaderTableName);
                // Same labelled query as GetSchedulingCompanies, narrowed to one company. The
                // result is still a DataTable, which may hold zero, one or several rows.
                Query.AppendFormat("WHERE NUM_DOC > 0 AND SchedulingDocumentId = {0} AND CompanyId = {1};", SchedulingDocumentId, CompanyId);

                return SqlHelper.ExecuteDatatable(Query.ToString(), ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception("GetSchedulingCompanies: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Obtiene la entidad
        /// </summary>
        /// <param name="row">Fila a extraer los datos</param>
        /// <returns>Nos devuelte la entidad de datos</returns>
        /// <exception cref="Exception"></exception>
        public CLS_SchedulingCompanies_Info GetEntityObject(DataRow row)
        {
            try
            {
                // A row with no values at all is rejected before any column is read.
                if (row.ItemArray.Length == 0)
                {
                    throw new Exception("El row no tiene elementos validos");
                }

                CLS_SchedulingCompanies_Info Response = new CLS_SchedulingCompanies_Info();

                // Each column is copied only when it is not DBNull, so null columns leave the
                // entity's default values. A column missing from the table makes the indexer
                // throw, and that error is wrapped below.
                if (row["num_doc"] != DBNull.Value)
                {
                    Response.Id = Convert.ToInt32(row["num_doc"]);
                }

                if (row["SchedulingDocumentId"] != DBNull.Value)
                {
                    Response.SchedulingDocumentId = Convert.ToInt32(row["SchedulingDocumentId"]);
                }

                if (row["CompanyId"] != DBNull.Value)
                {
                    Response.CompanyId = Convert.ToInt32(row["CompanyId"]);
                }

                if (row["Rfc"] != DBNull.Value)
                {
                    Response.Rfc = row["Rfc"].ToString();
                }

                if (row["Company"] != DBNull.Value)
                {
                    Response.Company = row["Company"].ToString();
                }

                if (row["Status"] != DBNull.Value)
                {
                    // The integer is cast to eStatus without a range check, so an unexpected
                    // number becomes an unnamed enum value and is not rejected.
                    Response.Status = (eStatus)Convert.ToInt32(row["Status"]);
                }

                if (row["StartDate"] != DBNull.Value)
                {
                    Response.StartDate = Convert.ToDateTime(row["StartDate"]);
                }

                if (row["EndDate"] != DBNull.Value)
                {
                    Response.EndDate = Convert.ToDateTime(row["EndDate"]);
                }

                if (row["Result"] != DBNull.Value)
                {
                    Response.Result = row["Result"].ToString();
                }

                if (row["Information"] != DBNull.Value)
                {
                    Response.Information = row["Information"].ToString();
                }

                return Response;
            }
            catch (Exception ex)
            {
                throw new Exception("GetEntityObject: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Inserta la informacion en la base de datos
        /// </summary>
        /// <param name="SchedulingCompaniesInfo">Datos a guardar en BD</param>
        /// <returns>Nos devuelve el num_doc</returns>
        /// <exception cref="ArgumentNullException"></exception>
        /// <exception cref="Exception"></exception>
        public int Insert(CLS_SchedulingCompanies_Info SchedulingCompaniesInfo)
        {
            try
            {
                if (SchedulingCompaniesInfo == null)
                {
                    throw new ArgumentNullException("El objeto no debe ser vacio");
                }

                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingCompanies");
                }
                
                // Id is not sent, because the book assigns num_doc. Rfc and Company must be
                // non-null because Trim is called on them. A null there throws and comes back
                // wrapped as "Insert: ...". Result and Information are passed untrimmed.
                var HeaderFields = new List<CLS_FieldValues>
                {
                    new CLS_FieldValues("SchedulingDocumentId", SchedulingCompaniesInfo.SchedulingDocumentId.ToString(), ModEnums.FieldType.NUMERICO),
                    new CLS_FieldValues("CompanyId", SchedulingCompaniesInfo.CompanyId.ToString(), ModEnums.FieldType.NUMERICO),
                    new CLS_FieldValues("Rfc", SchedulingCompaniesInfo.Rfc.Trim(), ModEnums.FieldType.Texto),
                    new CLS_FieldValues("Company", SchedulingCompaniesInfo.Company.Trim(), ModEnums.FieldType.Texto),
                    new CLS_FieldValues("Status", Convert.ToInt32(SchedulingCompaniesInfo.Status).ToString().Trim(), ModEnums.FieldType.NUMERICO),
                    new CLS_FieldValues("Result", SchedulingCompaniesInfo.Result, ModEnums.FieldType.Texto),
                    new CLS_FieldValues("Information", SchedulingCompaniesInfo.Information, ModEnums.FieldType.Texto)
                };

                // DateTime.MinValue marks a date as unset, so that field is left out of the insert
                // entirely.
                if (SchedulingCompaniesInfo.StartDate != DateTime.MinValue)
                {
                    // This uses the parameterless ToString(), which follows the current culture's
                    // date format. It is not the fixed pattern used by UpdateStatusAndStartDate
                    // and UpdateStartDate.
                    HeaderFields.Add(new CLS_FieldValues("StartDate", SchedulingCompaniesInfo.StartDate.ToString().Trim(), ModEnums.FieldType.Fecha));
                }

                if (SchedulingCompaniesInfo.EndDate != DateTime.MinValue)
                {
                    HeaderFields.Add(new CLS_FieldValues("EndDate", SchedulingCompaniesInfo.EndDate.ToString().Trim(), ModEnums.FieldType.Fecha));
                }
                
                 return Functions.InsertinBook(BookName, HeaderFields, null, ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception("Insert: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Actualiza la informacion del registro
        /// </summary>
        /// <param name="SchedulingCompaniesInfo">Informacion a guardar</param>
        /// <returns>Devuelve el num_doc del registro</returns>
        /// <exception cref="ArgumentNullException"></exception>
        /// <exception cref="Exception"></exception>
        public int Update(CLS_SchedulingCompanies_Info SchedulingCompaniesInfo)
        {
            try
            {
                if (SchedulingCompaniesInfo == null)
                {
                    throw new ArgumentNullException("El objeto no debe ser vacio");
                }

                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se encontro el book de encabezado SchedulingCompanies");
                }
                
                // The same field list as Insert, except that Result is trimmed null-safely, so a
                // null Result is accepted here. Rfc and Company must still be non-null.
                var HeaderFields = new List<CLS_FieldValues>
                {
                    new CLS_FieldValues("SchedulingDocumentId", SchedulingCompaniesInfo.SchedulingDocumentId.ToString(), ModEnums.FieldType.NUMERICO),
                    new CLS_FieldValues("CompanyId", SchedulingCompaniesInfo.CompanyId.ToString(), ModEnums.FieldType.NUMERICO),
                    new CLS_FieldValues("Rfc", SchedulingCompaniesInfo.Rfc.Trim(), ModEnums.FieldType.Texto),
                    new CLS_FieldValues("Company", SchedulingCompaniesInfo.Company.Trim(), ModEnums.FieldType.Texto),
                    new CLS_FieldValues("Status", Convert.ToInt32(SchedulingCompaniesInfo.Status).ToString(), ModEnums.FieldType.NUMERICO),
                    new CLS_FieldValues("Result", SchedulingCompaniesInfo.Result?.Trim(), ModEnums.FieldType.Texto),
                    new CLS_FieldValues("Information", SchedulingCompaniesInfo.Information, ModEnums.FieldType.Texto)
                };

                // A MinValue date is never sent, so this method has no way to send an empty
                // StartDate or EndDate.
                if (SchedulingCompaniesInfo.StartDate != DateTime.MinValue)
                {
                    HeaderFields.Add(new CLS_FieldValues("StartDate", SchedulingCompaniesInfo.StartDate.ToString().Trim(), ModEnums.FieldType.Fecha));
                }

                if (SchedulingCompaniesInfo.EndDate != DateTime.MinValue)
                {
                    HeaderFields.Add(new CLS_FieldValues("EndDate", SchedulingCompaniesInfo.EndDate.ToString().Trim(), ModEnums.FieldType.Fecha));
                }

                // The record is identified by the entity's Id, its num_doc, so an entity whose Id
                // was never set tells UpdateinBook to update Id 0.
                return Functions.UpdateinBook(BookName, HeaderFields, null, SchedulingCompaniesInfo.Id, ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception("Update: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Elimina el registro
        /// </summary>
        /// <param name="Id">Id del elemento a eliminar</param>
        /// <returns>Deuelve el numero de registros afectados</returns>
        public int LogicallyDelete(int Id)
        {
            try
            {
                StringBuilder Query = new StringBuilder();

                // Negates the key instead of removing the row, for example 42 becomes -42, which
                // hides it from every NUM_DOC > 0 filter. The WHERE has no sign check, so calling
                // this with -42 flips the row back to 42. There is no HeaderTableName guard, so an
                // unresolved book fails in the database and that error is wrapped below.
                Query.AppendLine($"UPDATE {HeaderTableName} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {Id}");
                Query.AppendLine("SELECT @@RowCount");

                return Convert.ToInt32(SqlHelper.ExecuteNonQuery(Query.ToString(), ConnectionString));
            }
            catch (Exception ex)
            {
                throw new Exception("LogicallyDelete: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Elimina el registro
        /// </summary>
        /// <param name="Id">Id del elemento a eliminar</param>
        /// <returns>Deuelve el numero de registros afectados</returns>
        public int Delete(int Id)
        {
            try
            {
                StringBuilder Query = new StringBuilder();

                // Physically removes the row. With no NUM_DOC > 0 filter, it also accepts a
                // negated key, so Delete(-42) removes a record that was logically deleted earlier.
                Query.AppendLine($"DELETE FROM {HeaderTableName} WHERE NUM_DOC = {Id}");

                return Convert.ToInt32(SqlHelper.ExecuteNonQuery(Query.ToString(), ConnectionString));
            }
            catch (Exception ex)
            {
                throw new Exception("Delete: " + ex.Message, ex);
            }
        }
    }
}
