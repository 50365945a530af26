/*
 * Reads and writes review ("Repaso") records kept in a book whose physical header table name is
 * looked up once, when the object is built. The constructor picks a connection string, creates the
 * master-data helper with it and stores the table name. Every SQL query and the delete build their
 * text against that stored name, while Insert and Update pass a list of column values to the book
 * functions keyed by BookName. All read paths map rows through GetEntityObject(DataRow). Delete
 * hides a row by negating its NUM_DOC, and the list and date lookups filter on NUM_DOC > 0 so
 * hidden rows drop out.
 */
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.EVRERA.DataAccess;

namespace SATProcessCore.DataLayer.SATWSProcess
{
    public class CLS_Repaso_DAL
    {
        /// <summary>
        /// Master-data helper built in the constructor with the same connection string; here it is
        /// used only to resolve the header table name.
        /// </summary>
        LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDAL ;
        public string ConnectionString { get; set; }

        /// <summary>
        /// Resolved once in the constructor and reused by every query. Insert and Update return 0
        /// when it is null or empty.
        /// </summary>
        private string HeaderTableName = string.Empty;
        /// <summary>
        /// A null, empty or whitespace-only argument falls back to the global system connection
        /// string, so the default call targets the system database.
        /// </summary>
        public CLS_Repaso_DAL(string ConnectionString = "") {
            this.ConnectionString = !(string.IsNullOrWhiteSpace(ConnectionString)) ? ConnectionString : LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
            MaestraDAL = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = this.ConnectionString };
            // The table name is fixed for the lifetime of the object, so a book whose table
            // changes later needs a new instance.
            HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
        }

        /// <summary>
        /// Used both to look up the header table and as the book key passed to InsertinBook and
        /// UpdateinBook, so all of them address the same book.
        /// </summary>
        public const string BookName = "RepasosSAT";

        public SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info GetEntityObject(int ID) {
            try
            {
                // ID is formatted as an integer literal into the WHERE clause. There is no NUM_DOC
                // > 0 filter, but a deleted row no longer matches its positive ID. For example,
                // after Delete(42) the row holds -42, so GetEntityObject(42) returns null.
                DataTable dt = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE {1} = {2};", HeaderTableName, "NUM_DOC", ID), ConnectionString);
                if (dt != null && dt.Rows.Count > 0) {
                    // Only the first matching row is mapped; any further rows are ignored.
                    return GetEntityObject(dt.Rows[0]);
                }
                return null;
            }
            catch (Exception)
            {
                // Rethrows unchanged, so callers see the original exception and stack trace.
                throw;
            }
        }

        /// <summary>
        /// A null row gives null. A DBNull column leaves the matching property at its default value
        /// instead of failing.
        /// </summary>
        public SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info GetEntityObject(DataRow row) {
            try
            {
                if (row != null) {
                    SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info OutObject = new EntityObjects.SATWSProcess.CLS_Repaso_Info();
                    if(row["NUM_DOC"] != DBNull.Value){
                        OutObject.ID = Convert.ToInt32(row["NUM_DOC"]);
                    }
                    if(row["IDINTERNO"] != DBNull.Value){
                        OutObject.IdInterno = row["IDINTERNO"].ToString();
                    }
                    if(row["FECHA"] != DBNull.Value){
                        OutObject.Fecha = Convert.ToDateTime(row["FECHA"]);
                    }
                    if(row["FECHAINICIAL"] != DBNull.Value){
                        OutObject.FechaInicial = Convert.ToDateTime(row["FECHAINICIAL"]);
                    }
                    if(row["FECHAFINAL"] != DBNull.Value){
                        OutObject.FechaFinal = Convert.ToDateTime(row["FECHAFINAL"]);
                    }
                    if(row["TIPOREPASO"] != DBNull.Value){
                        // Enum.Parse accepts either a member name or a numeric string. Insert
                        // stores the enum as its integer text, so a stored "2" parses to the
                        // member whose value is 2. Text that matches neither throws, and the
                        // exception reaches the caller.
                        OutObject.TipoRepaso = (SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Tipo_Repaso)Enum.Parse(typeof(SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Tipo_Repaso), row["TIPOREPASO"].ToString()) ;
                    }
                    if(row["MODOENVIO"] != DBNull.Value){
                        OutObject.ModoEnvio = (SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Modo_Envio)Enum.Parse(typeof(SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Modo_Envio), row["MODOENVIO"].ToString()) ;
                    }
                    if(row["ESTATUS"] != DBNull.Value){
                        OutObject.EstatusSolicitud = (SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Estatus_Solicitud)Enum.Parse(typeof(SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Estatus_Solicitud), row["ESTATUS"].ToString()) ;
                    }
                    if(row["TIPOCFDI"] != DBNull.Value){
                        OutObject.TipoCFDI = (SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Tipo_Comprobante)Enum.Parse(typeof(SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Tipo_Comprobante), row["TIPOCFDI"].ToString()) ;
                    }
                    if(row["IDPROYECTO"] != DBNull.Value){
                        // Converted to an int here, matching Insert and Update, which write this
                        // field as the text of the integer.
                        OutObject.IDProyecto = Convert.ToInt32(row["IDPROYECTO"]);
                    }
                    return OutObject;
                } else {
                    return null;
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Returns whatever InsertinBook returns. It returns 0 when RepasoInfo is null or the
        /// header table name is empty; in those cases nothing is written.
        /// </summary>
        public int Insert(SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info RepasoInfo) {
            try
            {
                if(RepasoInfo != null){
                    List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues> FieldValuesList = new List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>();
                    FieldValuesList.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IDINTERNO", RepasoInfo.IdInterno, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING));
                    // DateTime.ToString() without a format uses the current culture, so the text
                    // handed to the book depends on the machine's regional settings.
                    FieldValuesList.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FECHA", RepasoInfo.Fecha.ToString().Trim(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                    FieldValuesList.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FECHAINICIAL", RepasoInfo.FechaInicial.ToString().Trim(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                    FieldValuesList.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FECHAFINAL", RepasoInfo.FechaFinal.ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                    // Enum fields are written as their integer values in text form, which is the
                    // form the readers parse back with Enum.Parse.
                    FieldValuesList.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TIPOREPASO", ((int)RepasoInfo.TipoRepaso).ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.list));
                    FieldValuesList.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("MODOENVIO", ((int)RepasoInfo.ModoEnvio).ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.list));
                    FieldValuesList.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ESTATUS", ((int)RepasoInfo.EstatusSolicitud).ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.list));
                    FieldValuesList.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TIPOCFDI", ((int)RepasoInfo.TipoCFDI).ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.list));
                    // NUM_DOC is not in the list; the record key is left to the book insert
                    // routine.
                    FieldValuesList.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IDPROYECTO", RepasoInfo.IDProyecto.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.list));

                    if (!String.IsNullOrEmpty(HeaderTableName)) {
                        return  LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, FieldValuesList, null, ConnectionString);
                    }
                }
            }
            catch (Exception)
            {
                throw;
            }
            return 0;
        }

        /// <summary>
        /// Sends the same column list as Insert. RepasoInfo.ID selects the record, so it must hold
        /// the positive NUM_DOC read back from the table. Returns 0 when the input is null or the
        /// table name is empty.
        /// </summary>
        public int Update(SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info RepasoInfo) {
            try
            {
                if (RepasoInfo != null) {
                    List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues> FieldValuesList = 
                        new List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues> {
                            new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IDINTERNO", RepasoInfo.IdInterno, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING),
                            new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FECHA", RepasoInfo.Fecha.ToString().Trim(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime),
                            new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FECHAINICIAL", RepasoInfo.FechaInicial.ToString().Trim(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime),
                            new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FECHAFINAL", RepasoInfo.FechaFinal.ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime),
                            new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TIPOREPASO", ((int)RepasoInfo.TipoRepaso).ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.list),
                            new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("MODOENVIO", ((int)RepasoInfo.ModoEnvio).ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.list),
                            new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ESTATUS", ((int)RepasoInfo.EstatusSolicitud).ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.list),
                            new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TIPOCFDI", ((int)RepasoInfo.TipoCFDI).ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.list),
                            new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IDPROYECTO", RepasoInfo.IDProyecto.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.list)
                        };

                    if (!String.IsNullOrEmpty(HeaderTableName)) {
                        // The ID is passed separately from the field list, so NUM_DOC itself is
                        // never overwritten by an update.
                        return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, FieldValuesList, null, RepasoInfo.ID, ConnectionString);
                    }
                }
            }
            catch (Exception)
            {
                throw;
            }

            return 0;
        }

        public int Delete(int ID) {
            try
            {
                return Convert.ToInt32(SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount", HeaderTableName, ID), ConnectionString));
            }
            catch (Exception)
            {
                throw;
            }
        }
        
        /// <summary>
        /// The time of InitialDate is replaced by midnight and the time of EndDate by 23:59:59.
        /// Matching is exact equality, so stored FECHAINICIAL must be exactly midnight and
        /// FECHAFINAL exactly 23:59:59 of those days. Only the first matching live row is returned.
        /// </summary>
        public SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info GetEntityObjectByDates(DateTime InitialDate, DateTime EndDate ) {
            try
            {
                // NUM_DOC > 0 excludes rows hidden by Delete.
                DataTable dt = SqlHelper.ExecuteDatatable("SELECT * FROM " + HeaderTableName + " WHERE FECHAINICIAL = '" + InitialDate.ToString("yyyy-MM-dd 00:00:00") + "' AND FECHAFINAL = '" + EndDate.ToString("yyyy-MM-dd 23:59:59") + "' AND NUM_DOC > 0;", ConnectionString);
                if (dt != null && dt.Rows.Count > 0) {
                    return GetEntityObject(dt.Rows[0]);
                }
                return null;
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Lists every live row, meaning those with a positive NUM_DOC. It returns null rather than
        /// an empty list when no rows exist, so callers must test for null.
        /// </summary>
        public List<SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info> GetRepaso() {
            try
            {
                List<SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info> RepasoList = new List<SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info>();
                DataTable dt = SqlHelper.ExecuteDatatable("SELECT * FROM " + HeaderTableName + " WHERE  NUM_DOC > 0;", ConnectionString);
                if (dt != null && dt.Rows.Count > 0) {
                    foreach (DataRow row in dt.Rows) {
                        // Each row goes through the same mapping as the single-record readers, so
                        // a bad enum value in any row stops the whole list with an exception.
                        RepasoList.Add(GetEntityObject(row));
                    }
                } else {
                    return null;
                }

                return RepasoList;
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Same exact-boundary date match as GetEntityObjectByDates, narrowed further by review
        /// type and project ID. The type is compared as its integer value, in line with how Insert
        /// writes it.
        /// </summary>
        public SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info GetEntityObjectByDatesTypeAndProjectID(DateTime InitialDate, DateTime EndDate, SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info.Tipo_Repaso Tipo, int IDProyecto) {
            try
            {
                System.Text.StringBuilder SQLBuilder = new System.Text.StringBuilder();
                SQLBuilder.AppendLine("SELECT * FROM " + HeaderTableName + " WHERE");
                // The format specifier writes the date part of InitialDate and a literal 00:00:00,
                // so its time of day is discarded.
                SQLBuilder.AppendLine(String.Format("{0} = '{1:yyyy-MM-dd 00:00:00}'", "FECHAINICIAL", InitialDate));
                SQLBuilder.AppendLine(String.Format("AND {0} = '{1:yyyy-MM-dd 23:59:59}'", "FECHAFINAL", EndDate));
                SQLBuilder.AppendLine(String.Format("AND {0} = {1}", "TIPOREPASO", (int)Tipo));
                SQLBuilder.AppendLine(String.Format("AND {0} = {1}", "IDPROYECTO", IDProyecto));
                // AppendLine separates each condition with a line break, so each AND clause starts
                // on its own line of the SQL text.
                SQLBuilder.AppendLine( "AND NUM_DOC > 0");
                
                DataTable dt = SqlHelper.ExecuteDatatable(SQLBuilder.ToString(), ConnectionString);
                if (dt.Rows.Count > 0)
                { 
                    // Returns the first live row that matches all four conditions, or null when
                    // none does.
                    return GetEntityObject(dt.Rows[0]); 
                }
                return null;
            }
            catch (Exception)
            {
                throw;
            }
        }
    }
}
