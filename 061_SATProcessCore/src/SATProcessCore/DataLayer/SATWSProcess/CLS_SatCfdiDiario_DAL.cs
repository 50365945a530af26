/*
 * Keeps a per-day, per-type record of CFDI counts in the SAT_CFDI_Diario book and compares those
 * counts with the documents already stored in gMaestrasat, so that each day can be labelled.
 * Writes go through Functions.InsertinBook and Functions.UpdateinBook by book name. Reads build
 * SQL against the header table name that CLS_MAESTRA resolves for the book when the instance is
 * constructed. The GetData family builds one Diario per calendar day, fills the ...SAT counts and
 * flags from book rows fetched through CLS_SatCfdiDiario_BAL, then fills the ...BD counts from two
 * grouped queries: one for documents the RFC issued and one for documents it received from others.
 * The generarRecomendaciones variants turn that list into DataSets carrying totals, a Status of 1
 * or 0 and, in most variants, a message picked by a decision tree; each public GetRelacionCFDI
 * method chains one GetData method into one of these builders.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Text;
using HtmlAgilityPack;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.EVRERA.BackgroundTask;

using SATProcessCore.EntityObjects.SATWSProcess;




namespace SATProcessCore.DataLayer.SATWSProcess
{
    public class CLS_SatCfdiDiario_DAL
    {
        /// <summary>
        /// Book name passed to GetHeaderTableName, InsertinBook and UpdateinBook. Several read
        /// methods repeat it literally in their error text, so renaming it means changing those
        /// strings as well.
        /// </summary>
        public const String BookName = "SAT_CFDI_Diario";
        /// <summary>
        /// Public, and replaced outright by GetEntityObjectByRankMultiEmpresa, so a reference taken
        /// before that call no longer matches the one the instance holds afterwards.
        /// </summary>
        public LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDAL;
        /// <summary>
        /// Physical header table of the book, looked up in the constructor and reused by every SQL
        /// read on this instance; each read throws before querying when it is null or empty.
        /// GetEntityObjectByRankMultiEmpresa overwrites it with the name found through its own
        /// connection, and later calls on the same instance keep that value.
        /// </summary>
        string HeaderTableName;

        #region Propiedades
        /// <summary>
        /// Used for the header lookup, the book writes and most reads. GetData reads gMaestrasat
        /// through the global system connection instead, and the project and multi-company methods
        /// use the connection string passed to them.
        /// </summary>
        public string ConnectionString { get; set; }
        #endregion //Propiedades

        #region Constructor
        ///<summary> Constructor de la clase </summary>
        public CLS_SatCfdiDiario_DAL(string ConnectionString = "")
        {
            // A null, empty or whitespace argument falls back to the global system connection, so
            // the parameterless constructor and one given an empty string behave the same.
            if (string.IsNullOrWhiteSpace(ConnectionString))
                this.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
            else
                this.ConnectionString = ConnectionString;

            // The book metadata helper gets the same connection, so the header table is looked up
            // in the database this instance writes to.
            this.MaestraDAL = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = this.ConnectionString };

            // Resolved only once here. The constructor stores whatever the lookup returns, which
            // is why each read method checks the name itself before building SQL.
            this.HeaderTableName = this.MaestraDAL.GetHeaderTableName(BookName);
        }
        #endregion //Constructor

        #region Methods

        #region Insert
        // <summary>Método que inserta un registro nuevo a SAT_DIARIO</summary>
        // <returns>Número de documento del registro.</returns>
        public int Insert(CLS_SatCfdiDiarioInfo CFDIDiarioInfo)
        {
            // Maps the entity to six typed field values and hands them to the book insert,
            // returning its result. Booleans go in as 1 or 0 and enums as their integer values.
            // Fecha goes through DateTime.ToString(), so its text follows the current culture and
            // includes the time. A null entity throws, and every exception is rethrown as a new
            // Exception whose message is prefixed with "Insert: ", dropping the original type and
            // stack trace.
            try
            {
                if (CFDIDiarioInfo != null)
                {
                    // These are the same column names GetEntityObject(DataRow) reads back, so a
                    // rename must be made in both places.
                    List<CLS_FieldValues> Fields = new List<CLS_FieldValues>();
                    // The enum is cast to int before ToString so that the NUMERIC field receives
                    // the number, not the member name.
                    Fields.Add(new CLS_FieldValues("TipoComprobante", ((int)CFDIDiarioInfo.TipoComprobante).ToString(), FieldType.NUMERIC));
                    Fields.Add(new CLS_FieldValues("Cantidad", CFDIDiarioInfo.Cantidad.ToString(), FieldType.NUMERIC));
                    // True becomes "1" and false "0". GetEntityObject later reads this column back
                    // with Convert.ToBoolean on its text.
                    Fields.Add(new CLS_FieldValues("MasQuinientos", ((CFDIDiarioInfo.MasQuinientos) ? 1 : 0).ToString(), FieldType.NUMERIC));
                    Fields.Add(new CLS_FieldValues("Estatus", ((int)CFDIDiarioInfo.Estatus).ToString(), FieldType.NUMERIC));
                    Fields.Add(new CLS_FieldValues("IdSolicitud", CFDIDiarioInfo.IdSolicitud.ToString(), FieldType.NUMERIC));
                    Fields.Add(new CLS_FieldValues("Fecha", CFDIDiarioInfo.Fecha.ToString(), FieldType.Date));
                    // No record number is passed, only the book name and fields, so the returned
                    // int is the caller's only handle to the new row.
                    return Functions.InsertinBook(BookName, Fields, null, ConnectionString);
                }
                else
                    throw new Exception("No se recibio parametro para agregar.");
            }
            catch (Exception e)
            {
                throw new Exception("Insert: " + e.Message);
            }
        }
        #endregion //Insert

        #region Update
        // <summary>Método que Actualiza un registro nuevo de SAT_DIARIO a BD</summary>
        // <returns>Número de documento del registro.</returns>
        public int Update(CLS_SatCfdiDiarioInfo CFDIDiarioInfo)
        {
            // Rewrites Fecha, TipoComprobante, Cantidad and MasQuinientos on the record whose
            // number is in Id. Estatus and IdSolicitud are left out of the list and are changed
            // only by UpdateBySolicitud. Id must already hold the record number, as
            // GetIdCFDIDiario, GetDailyByDaily or GetEntityObject supply it. Null input and any
            // failure surface as an Exception prefixed with "Update: ".
            try
            {
                if (CFDIDiarioInfo != null)
                {
                    List<CLS_FieldValues> Fields = new List<CLS_FieldValues>();
                    Fields.Add(new CLS_FieldValues("Fecha", CFDIDiarioInfo.Fecha.ToString(), FieldType.Date));
                    Fields.Add(new CLS_FieldValues("TipoComprobante", ((int)CFDIDiarioInfo.TipoComprobante).ToString(), FieldType.NUMERIC));
                    Fields.Add(new CLS_FieldValues("Cantidad", CFDIDiarioInfo.Cantidad.ToString(), FieldType.NUMERIC));
                    Fields.Add(new CLS_FieldValues("MasQuinientos", ((CFDIDiarioInfo.MasQuinientos) ? 1 : 0).ToString(), FieldType.NUMERIC));
                    return Functions.UpdateinBook(BookName, Fields, null, CFDIDiarioInfo.Id, ConnectionString);
                }
                else
                    throw new Exception("No se recibio parametro para agregar.");
            }
            catch (Exception e)
            {
                throw new Exception("Update: " + e.Message);
            }
        }

        /// <summary>
        /// Changes only Estatus and IdSolicitud of the record Id, leaving date, type, count and
        /// flag untouched, so it can follow Insert or Update without overwriting the counts. The
        /// row is picked by Id; IdSolicitud is only a value written to it.
        /// </summary>
        public int UpdateBySolicitud(CLS_SatCfdiDiarioInfo CFDIDiarioInfo)
        {
            try
            {
                if (CFDIDiarioInfo != null)
                {
                    List<CLS_FieldValues> Fields = new List<CLS_FieldValues>();
                    Fields.Add(new CLS_FieldValues("Estatus", ((int)CFDIDiarioInfo.Estatus).ToString(), FieldType.NUMERIC));
                    Fields.Add(new CLS_FieldValues("IdSolicitud", CFDIDiarioInfo.IdSolicitud.ToString(), FieldType.NUMERIC));
                    return Functions.UpdateinBook(BookName, Fields, null, CFDIDiarioInfo.Id, ConnectionString);
                }
                else
                    throw new Exception("No se recibio parametro para agregar.");
            }
            catch (Exception e)
            {
                throw new Exception($"UpdateBySolicitud: {e.Message}");
            }
        }
        #endregion //Update

        #region InsertBySolicitud
        // <summary>Método que inserta un registro nuevo a SAT_DIARIO</summary>
        // <returns>Número de documento del registro.</returns>
        public int InsertBySolicitud(CLS_SatCfdiDiarioInfo CFDIDiarioInfo)
        {
            // Creates a record holding the date, type, Estatus and IdSolicitud, but no Cantidad or
            // MasQuinientos. If Cantidad stays null, GetEntityObjectByRank, ...ByRankType,
            // ...ByRankandproject and ...ByRankMultiEmpresa do not return the row, because they
            // require Cantidad IS NOT NULL. GetIdCFDIDiario and GetDailyByDaily still find it, and
            // so does GetEntityObjectByRankStatus once Estatus is positive.
            try
            {
                if (CFDIDiarioInfo != null)
                {
                    List<CLS_FieldValues> Fields = new List<CLS_FieldValues>();
                    Fields.Add(new CLS_FieldValues("Fecha", CFDIDiarioInfo.Fecha.ToString(), FieldType.Date));
                    Fields.Add(new CLS_FieldValues("TipoComprobante", ((int)CFDIDiarioInfo.TipoComprobante).ToString(), FieldType.NUMERIC));
                    Fields.Add(new CLS_FieldValues("Estatus", ((int)CFDIDiarioInfo.Estatus).ToString(), FieldType.NUMERIC));
                    Fields.Add(new CLS_FieldValues("IdSolicitud", CFDIDiarioInfo.IdSolicitud.ToString(), FieldType.NUMERIC));
                    return Functions.InsertinBook(BookName, Fields, null, ConnectionString);
                }
                else
                    throw new Exception("No se recibio parametro para agregar.");
            }
            catch (Exception e)
            {
                throw new Exception($"InsertBySolicitud: {e.Message}");
            }
        }
        #endregion //InsertBySolicitud
        #region Methods Constult

        /// <summary> 
        /// Obtiene identitad registrada en el diario.
        /// </summary>
        public int GetIdCFDIDiario(CLS_SatCfdiDiarioInfo DiarioInfo)
        {
            // Looks up the record number of the row for one date and one comprobante type,
            // returning 0 when none exists. Fecha is rendered as yyyy-MM-dd, so its time part
            // plays no role, and TipoComprobante is sent as its integer value. NUM_DOC > 0
            // excludes rows with a zero or negative document number. If several rows match, the
            // scalar comes from the first one returned; there is no ORDER BY to fix which.
            try
            {
                // The check sits here rather than in the constructor, because the constructor
                // keeps whatever name the book lookup gave back.
                if (String.IsNullOrEmpty(HeaderTableName))
                    throw new Exception("No encontré la tabla de encabezado del book [SAT_CFDI_Diario].");

                StringBuilder sql = new StringBuilder();
                // Example: Fecha 2019-04-09 14:30 with type value 1 yields WHERE Fecha =
                // '2019-04-09' followed, on a new line from AppendLine, by AND TipoComprobante = 1
                // AND NUM_DOC > 0.
                sql.AppendLine(string.Format("SELECT NUM_DOC FROM {0} WHERE {1} = '{2:yyyy-MM-dd}'",
                    HeaderTableName, "Fecha",
                    DiarioInfo.Fecha));
                sql.AppendLine(string.Format("AND {0} = {1} AND NUM_DOC > 0",
                    "TipoComprobante", (int)DiarioInfo.TipoComprobante));

                object result = null;

                result = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(sql.ToString(), ConnectionString, 900);

                // A null scalar, meaning no row matched, maps to 0; any other value goes through
                // Convert.ToInt32.
                return (result == null) ? 0 : Convert.ToInt32(result);
            }
            catch (Exception e)
            {
                throw new Exception("GetIdCFDIDiario: " + e.Message);
            }
        }

       
        /// <summary>
        /// Uses the same date-and-type filter as GetIdCFDIDiario, but loads the whole row and maps
        /// it with GetEntityObject(DataRow). Only the first row is mapped when several match.
        /// </summary>
        public CLS_SatCfdiDiarioInfo GetDailyByDaily(CLS_SatCfdiDiarioInfo DiarioInfo)
        {
            try
            {
                if (String.IsNullOrEmpty(HeaderTableName))
                    throw new Exception("No encontré la tabla de encabezado del book [SAT_CFDI_Diario].");

                StringBuilder sql = new StringBuilder();
                sql.AppendLine(string.Format("SELECT * FROM {0} WHERE {1} = '{2:yyyy-MM-dd}'",
                    HeaderTableName, "Fecha",
                    DiarioInfo.Fecha));
                sql.AppendLine(string.Format("AND {0} = {1} AND NUM_DOC > 0",
                    "TipoComprobante", (int)DiarioInfo.TipoComprobante));


                DataTable DT = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sql.ToString(), ConnectionString, 900);

                // No match returns null rather than throwing, so callers have to test the result
                // before using it.
                if (DT.Rows.Count == 0)
                    return null;

                return GetEntityObject(DT.Rows[0]);
            }
            catch (Exception e)
            {
                throw new Exception("GetDailyByDaily: " + e.Message);
            }
        }
        #endregion //Methods Constult

        /// <summary>
        /// Loads one record by NUM_DOC. Unlike GetDailyByDaily it never returns null. A missing row
        /// raises "Datatable vacio" and a missing header table raises the book-not-found text, both
        /// wrapped under "GetEntityObjects: ".
        /// </summary>
        public CLS_SatCfdiDiarioInfo GetEntityObject(long Id)
        {
            try
            {
                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    DataTable DT = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", HeaderTableName, Id), ConnectionString);

                    if (DT != null && DT.Rows.Count > 0)
                        return GetEntityObject(DT.Rows[0]);
                    else
                        throw new Exception("Datatable vacio");
                }
                else
                    throw new Exception(String.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch (Exception e)
            {
                throw new Exception(String.Format("GetEntityObjects: {0}", e.Message));
            }
        }

        /// <summary>
        /// Reads a date range from the database given by ConeccionSucursales. It first replaces
        /// MaestraDAL and HeaderTableName with ones resolved through that connection. That shared
        /// state stays changed, so later methods on this instance combine this table name with
        /// their own ConnectionString. Rows with a null Cantidad or NUM_DOC &lt;= 0 are left out,
        /// and no match gives an empty list.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRankMultiEmpresa(DateTime InitialDate, DateTime FinalDate, string ConeccionSucursales)
        {
            try
            {
                this.MaestraDAL = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                this.MaestraDAL.ConnectionString = ConeccionSucursales;
                this.HeaderTableName = this.MaestraDAL.GetHeaderTableName(BookName);

                List<CLS_SatCfdiDiarioInfo> ListSatCFDIDiario = new List<CLS_SatCfdiDiarioInfo>();

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    // Bounds are written as yyyy-MM-dd literals, so the time parts of the
                    // arguments drop out. Example: 2019-01-01 to 2019-12-31 gives Fecha between
                    // '2019-01-01' AND '2019-12-31', both ends included.
                    DataTable DT = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1} between '{2}' AND '{3}' AND NUM_DOC>0 AND {4} is not null",
                        HeaderTableName, "Fecha",
                        InitialDate.ToString("yyyy-MM-dd"),
                        FinalDate.ToString("yyyy-MM-dd"),
                        "Cantidad"), ConeccionSucursales);

                    if (DT != null && DT.Rows.Count > 0)
                        foreach (DataRow Row in DT.Rows)
                            ListSatCFDIDiario.Add(GetEntityObject(Row));
                    return ListSatCFDIDiario;
                }
                else
                    throw new Exception(String.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch (Exception e)
            {
                throw new Exception(String.Format("GetEntityObjectByRankMultiEmpresa: {0}", e.Message));
            }
        }

        /// <summary>
        /// Returns every book row of any type whose Fecha lies from InitialDate through FinalDate
        /// inclusive and whose Cantidad is not null, using this instance's connection and header
        /// table. Example: 2019-04-01 10:00 to 2019-04-30 gives Fecha &gt;= '2019-04-01' AND Fecha
        /// &lt;= '2019-04-30'.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRank(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                List<CLS_SatCfdiDiarioInfo> ListSatCFDIDiario = new List<CLS_SatCfdiDiarioInfo>();

                if (String.IsNullOrEmpty(HeaderTableName))
                    throw new Exception("No encontré la tabla de encabezado del book [SAT_CFDI_Diario].");


                StringBuilder sql = new StringBuilder();
                sql.AppendLine(string.Format("SELECT * FROM {0} WHERE {1} >= '{2:yyyy-MM-dd}'",
                    HeaderTableName, "Fecha",
                    InitialDate));
                sql.AppendLine(string.Format("AND {0} <= '{1:yyyy-MM-dd}'",
                    "Fecha", FinalDate));
                sql.AppendLine("AND NUM_DOC > 0 AND Cantidad IS NOT NULL");

                DataTable DT = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sql.ToString(), ConnectionString);

                // Rows are mapped in whatever order the database returns them, since the query has
                // no ORDER BY.
                foreach (DataRow Row in DT.Rows)
                    ListSatCFDIDiario.Add(GetEntityObject(Row));
                return ListSatCFDIDiario;
            }
            catch (Exception e)
            {
                throw new Exception("GetEntityObjectByRank: " + e.Message);
            }
        }

        /// <summary>
        /// Applies the same range and Cantidad filter as GetEntityObjectByRank, but against the
        /// database in builderconnection. That database's header table is resolved into a local
        /// variable, so the instance's HeaderTableName and MaestraDAL are left as they were. An
        /// empty result gives an empty list; a missing book throws.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRankandproject(DateTime InitialDate, DateTime FinalDate, string builderconnection)
        {
            try
            {
                string headertablename = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = builderconnection }.GetHeaderTableName(BookName);
                List<CLS_SatCfdiDiarioInfo> ListSatCFDIDiario = new List<CLS_SatCfdiDiarioInfo>();

                if (String.IsNullOrEmpty(headertablename))
                    throw new Exception(String.Format("No encontré la tabla de encabezado del book [{0}].", BookName));


                // Placeholder {1} appears twice, so both bounds apply to Fecha.
                String Query = String.Format("SELECT * FROM {0} WHERE {1}>='{2}' AND {1}<='{3}' AND NUM_DOC>0 AND {4} is not null",
                    headertablename, "Fecha",
                    InitialDate.ToString("yyyy-MM-dd"), FinalDate.ToString("yyyy-MM-dd"),
                    "Cantidad");

                DataTable DT = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query, builderconnection);

                if (DT != null && DT.Rows.Count > 0)
                    foreach (DataRow Row in DT.Rows)
                        ListSatCFDIDiario.Add(GetEntityObject(Row));
                return ListSatCFDIDiario;
            }
            catch (Exception e)
            {
                throw new Exception(String.Format("GetEntityObjectByRank: {0}", e.Message));
            }
        }


        /// <summary>
        /// Returns rows of one type, matching Tipo against the integer TipoComprobante, in the
        /// inclusive date range whose Estatus is greater than zero. There is no Cantidad filter
        /// here, which is the difference from GetEntityObjectByRankType.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRankStatus(DateTime InitialDate, DateTime FinalDate, int Tipo)
        {
            try
            {
                List<CLS_SatCfdiDiarioInfo> ListSatCFDIDiario = new List<CLS_SatCfdiDiarioInfo>();

                if (String.IsNullOrEmpty(HeaderTableName))
                    throw new Exception(String.Format("No encontré la tabla de encabezado del book [{0}].", BookName));


                // Example: Tipo 2 over April 2019 gives Fecha>='2019-04-01' AND
                // Fecha<='2019-04-30' AND Estatus>0 AND TipoComprobante=2 AND NUM_DOC>0.
                DataTable DT = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1}>='{2}' AND {1}<='{3}' AND {4}>0 AND {5}={6} AND NUM_DOC>0", HeaderTableName, "Fecha", InitialDate.ToString("yyyy-MM-dd"), FinalDate.ToString("yyyy-MM-dd"), "Estatus", "TipoComprobante", Tipo), ConnectionString);

                if (DT != null && DT.Rows.Count > 0)
                    foreach (DataRow Row in DT.Rows)
                        ListSatCFDIDiario.Add(GetEntityObject(Row));
                return ListSatCFDIDiario;
            }
            catch (Exception e)
            {
                throw new Exception(String.Format("GetEntityObjectByRank: {0}", e.Message));
            }
        }

        //2019-04-09
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRankType(DateTime InitialDate, DateTime FinalDate, int Tipo)
        {
            // Works like GetEntityObjectByRank but keeps only the TipoComprobante value in Tipo,
            // and it still requires a non-null Cantidad. Example: April 2019 with Tipo 1 ends with
            // AND TipoComprobante = 1 AND NUM_DOC > 0 and AND Cantidad IS NOT NULL on separate
            // lines.
            try
            {
                List<CLS_SatCfdiDiarioInfo> ListSatCFDIDiario = new List<CLS_SatCfdiDiarioInfo>();

                if (String.IsNullOrEmpty(HeaderTableName))
                    throw new Exception("No encontré la tabla de encabezado del book [SAT_CFDI_Diario].");


                StringBuilder sql = new StringBuilder();
                sql.AppendLine(string.Format("SELECT * FROM {0} WHERE {1} >= '{2:yyyy-MM-dd}'",
                    HeaderTableName, "Fecha",
                    InitialDate));
                sql.AppendLine(string.Format("AND {0} <= '{1:yyyy-MM-dd}'",
                    "Fecha", FinalDate));
                sql.AppendLine(string.Format("AND {0} = {1} AND NUM_DOC > 0",
                    "TipoComprobante", Tipo));
                sql.AppendLine("AND Cantidad IS NOT NULL");

                DataTable DT = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sql.ToString(), ConnectionString);
                foreach (DataRow Row in DT.Rows)
                    ListSatCFDIDiario.Add(GetEntityObject(Row));
                return ListSatCFDIDiario;
            }
            catch (Exception e)
            {
                throw new Exception("GetEntityObjectByRankType: " + e.Message);
            }
        }
        #region Obtain Entities
        /// <summary>
        /// Maps one header-table row to the entity. The row's table must have the columns NUM_DOC,
        /// Fecha, TipoComprobante, Cantidad, MasQuinientos, Estatus, IdSolicitud and FHA_CAMBIO,
        /// because the DataRow indexer throws for a column name the table lacks; the SELECT *
        /// queries in this class supply them. Parse errors and missing columns surface as
        /// "GetEntityObject: " plus the message, and the calling method wraps that again.
        /// </summary>
        public CLS_SatCfdiDiarioInfo GetEntityObject(DataRow Row)
        {
            try
            {
                if (Row == null)
                    throw new Exception("No se recibio renglon para iniciar objeto");

                CLS_SatCfdiDiarioInfo CFDIDiarioInfo = new CLS_SatCfdiDiarioInfo();

                // Cast Values in DataRow Object
                if (Row["NUM_DOC"] != null)
                    CFDIDiarioInfo.Id = Int32.Parse(Row["NUM_DOC"].ToString());
                // DateTime.Parse reads the column's text under the current culture. The GetData
                // methods match this value against midnight Diario dates with ==, so it must carry
                // no time part to be found.
                if (Row["Fecha"] != null)
                    CFDIDiarioInfo.Fecha = DateTime.Parse(Row["Fecha"].ToString());
                // Enum.Parse accepts the stored number as text, such as "2", and returns that
                // value even when the enum defines no member for it.
                if (Row["TipoComprobante"] != null)
                    CFDIDiarioInfo.TipoComprobante = (CLS_SatCfdiDiarioInfo.Tipo)Enum.Parse(typeof(CLS_SatCfdiDiarioInfo.Tipo), Row["TipoComprobante"].ToString());
                // Cast Values in DataRow Object
                if (!String.IsNullOrEmpty(Row["Cantidad"].ToString()))
                    CFDIDiarioInfo.Cantidad = Int32.Parse(Row["Cantidad"].ToString());
                // Convert.ToBoolean on a string accepts only "True" or "False" in any case, so the
                // stored value must read as one of those once turned to text. Text such as "1"
                // makes it throw FormatException.
                if (!String.IsNullOrEmpty(Row["MasQuinientos"].ToString()))
                    CFDIDiarioInfo.MasQuinientos = Convert.ToBoolean(Row["MasQuinientos"].ToString());
                if (Row["Estatus"] != null && !String.IsNullOrEmpty(Row["Estatus"].ToString()))
                    CFDIDiarioInfo.Estatus = (CLS_SatCfdiDiarioInfo.TEstatus)Enum.Parse(typeof(CLS_SatCfdiDiarioInfo.TEstatus), Row["Estatus"].ToString());
                if (Row["IdSolicitud"] != null && !String.IsNullOrEmpty(Row["IdSolicitud"].ToString()))
                    CFDIDiarioInfo.IdSolicitud = Int32.Parse(Row["IdSolicitud"].ToString());
                // Actualizado only records whether FHA_CAMBIO holds any non-blank value; the
                // change date itself is not kept. The GetData methods merge this flag into
                // Diario.Actualizado.
                if (Row["FHA_CAMBIO"] != null && !String.IsNullOrEmpty(Row["FHA_CAMBIO"].ToString().Trim()))
                    CFDIDiarioInfo.Actualizado = true;
                else
                    CFDIDiarioInfo.Actualizado = false;
                return CFDIDiarioInfo;
            }
            catch (Exception e)
            {
                throw new Exception("GetEntityObject: " + e.Message);
            }
        }
        #endregion Obtain Entities




        /// <summary>
        /// Builds the daily comparison for month mes of anio, or for the whole year when mes is 0,
        /// through GetData. It then labels the days with generarRecomendaciones, which returns two
        /// tables related by Fecha. Any failure, including one already wrapped by GetData, is
        /// wrapped again with the "GetRelacionCFDI: " prefix.
        /// </summary>
        public DataSet GetRelacionCFDI(Int32 mes, Int32 anio, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                List<Diario> ListRelacionCFDI = GetData(mes, anio, CallBack);
                return generarRecomendaciones(ListRelacionCFDI);
            }
            catch (Exception e)
            {
                throw new Exception(String.Format("GetRelacionCFDI: {0}", e.Message));
            }
        }

        /// <summary>
        /// Project variant. GetDatabyproject reads both the book rows and the gMaestrasat counts
        /// through builderconnection. generarRecomendacioneswithacciones then returns header and
        /// detail tables whose Status is 1 exactly when the totals match, with no message column.
        /// </summary>
        public DataSet GetRelacionCFDIbyproject(Int32 mes, Int32 anio, string builderconnection, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                DataTable DT = new DataTable();
                new SATProcessCore.BusinessLayer.SATWSProcess.CLS_Solicitud_BAL("");
                List<Diario> ListRelacionCFDI = GetDatabyproject(mes, anio, builderconnection, CallBack);
                return generarRecomendacioneswithacciones(ListRelacionCFDI);
            }
            catch (Exception e)
            {
                throw new Exception(String.Format("GetRelacionCFDI: {0}", e.Message));
            }
        }

        /// <summary>
        /// Behaves like GetRelacionCFDIbyproject but covers any inclusive day range instead of a
        /// month or a year; GetDatabyprojectandfechas expands the range into days.
        /// </summary>
        public DataSet GetRelacionCFDIbyprojectandfechas(DateTime fechainicial, DateTime fechafinal, string builderconnection, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                DataTable DT = new DataTable();
                new SATProcessCore.BusinessLayer.SATWSProcess.CLS_Solicitud_BAL("");
                List<Diario> ListRelacionCFDI = GetDatabyprojectandfechas(fechainicial, fechafinal, builderconnection, CallBack);
                return generarRecomendacioneswithacciones(ListRelacionCFDI);
            }
            catch (Exception e)
            {
                throw new Exception(String.Format("GetRelacionCFDI: {0}", e.Message));
            }
        }


        /// <summary>
        /// Multi-company variant. Counts come from GetDataMultiEmp for the given rfc and
        /// ConeccionSucursales, and generarRecomendacionesMultiEmpresa returns a single table in
        /// which every row is stamped with NameProject. aux makes the day list start on October 1
        /// of the year before anioinicio.
        /// </summary>
        public DataSet GetRelacionCFDIMultiEmp(Int32 mesinicial, Int32 mesfinal, Int32 anioinicio, Int32 aniofin, CLS_BackgroundCallBack CallBack, string rfc, string ConeccionSucursales, string NameProject, bool aux = false)
        {
            try
            {
                List<Diario> ListRelacionCFDI = GetDataMultiEmp(mesinicial, mesfinal, anioinicio, aniofin, CallBack, rfc, ConeccionSucursales, aux);
                return generarRecomendacionesMultiEmpresa(ListRelacionCFDI, NameProject);
            }
            catch (Exception e)
            {
                throw new Exception(String.Format("GetRelacionCFDIMultiEmp: {0}", e.Message));
            }
        }

        //2019-04-09
        public DataSet GetRelacionCFDIWS(Int32 mes, Int32 anio, CLS_BackgroundCallBack CallBack)
        {
            // Uses the same data as GetRelacionCFDI, but labels it with generarRecomendacionesWS,
            // whose decision tree and override differ from generarRecomendaciones.
            try
            {
                List<Diario> ListRelacionCFDI = GetData(mes, anio, CallBack);
                return generarRecomendacionesWS(ListRelacionCFDI);
            }
            catch (Exception e)
            {
                throw new Exception(String.Format("GetRelacionCFDI: {0}", e.Message));
            }
        }
        #endregion Methods

        /// <summary>
        /// Holds one calendar day of the comparison: ...SAT counts taken from book rows, ...BD
        /// counts taken from gMaestrasat, and three TiposComprobante flags. The flags record which
        /// sides had book rows, had updated book rows, or were marked MasQuinientos. A GetData
        /// method creates one instance per day and later finds it again by exact Fecha equality.
        /// </summary>
        public class Diario
        {
            /// <summary>
            /// Ambos is reached only through the merge in the GetData methods: a day flagged
            /// Emitidos that then gets a received row becomes Ambos, and the same holds the other
            /// way round. The numeric value, 0 to 3, is what the "+500" column of
            /// generarRecomendaciones stores.
            /// </summary>
            public enum TiposComprobante
            {
                Ninguno = 0,
                Emitidos = 1,
                Recibidos = 2,
                Ambos = 3,
            }

            /// <summary>
            /// Counts start at 0 and every flag at Ninguno. A day with no book rows and no stored
            /// documents is therefore labelled "Analizar por Metadatos" by generarRecomendaciones,
            /// but gets Status 1 from generarRecomendacioneswithacciones, because 0 equals 0.
            /// </summary>
            public Diario(DateTime Fecha)
            {
                this.Fecha = Fecha;
                this.CantidadEmitidosSAT = 0;
                this.CantidadRecibidoSAT = 0;
                this.CantidadEmitidosBD = 0;
                this.CantidadRecibidosBD = 0;
                this.AnalisisExecutado = TiposComprobante.Ninguno;
                this.Actualizado = TiposComprobante.Ninguno;
                this.MasQuinientos = TiposComprobante.Ninguno;
            }

            /// <summary>
            /// Compared with == by the GetData lookups, so the day list holds midnight dates and
            /// only date-only values from the database match them.
            /// </summary>
            public DateTime Fecha { get; set; }

            public Int32 CantidadEmitidosSAT { get; set; }

            public Int32 CantidadRecibidoSAT { get; set; }

            public Int32 CantidadEmitidosBD { get; set; }

            public Int32 CantidadRecibidosBD { get; set; }

            /// <summary>
            /// Which sides had at least one book row for this day, whatever that row's count.
            /// </summary>
            public TiposComprobante AnalisisExecutado { get; set; }
            /// <summary>
            /// Which sides had a book row with a non-blank FHA_CAMBIO.
            /// </summary>
            public TiposComprobante Actualizado { get; set; }
            /// <summary>
            /// Which sides had a book row with MasQuinientos set.
            /// </summary>
            public TiposComprobante MasQuinientos { get; set; }
        }


        #region Methods Privados
        /// <summary>
        /// Returns one table with one row per Diario, in list order. Each row holds the totals, the
        /// two-digit month, NameProject, a message and a Status of 1 only when the message is "OK".
        /// A day is OK only when the totals match and both sides were analysed. Otherwise, four
        /// cases apply. A missing analysed side, or more stored than SAT documents without a
        /// MasQuinientos flag, gives an "Analizar por Metadatos" label. More stored documents with
        /// a flag gives a Metadatos[WS] label. Fewer stored than SAT documents gives a Descarga
        /// label.
        /// </summary>
        private DataSet generarRecomendacionesMultiEmpresa(List<Diario> _Datos, string NameProject)
        {
            try
            {
                DataTable DT = new DataTable();
                DT.Columns.Add("Fecha", typeof(DateTime));
                DT.Columns.Add("SAT", typeof(Int32));
                DT.Columns.Add("BD", typeof(Int32));
                DT.Columns.Add("Status", typeof(Int32));
                // Filled with ToString("MM"), which zero-pads, so April becomes "04".
                DT.Columns.Add("Mes", typeof(String));
                DT.Columns.Add("Proyecto", typeof(String));
                DT.Columns.Add("Msj");

                foreach (Diario Day in _Datos)
                {
                    DataRow Row = DT.NewRow();
                    Int32 CantidadSAT = Day.CantidadEmitidosSAT + Day.CantidadRecibidoSAT;
                    Int32 CantidadBD = Day.CantidadEmitidosBD + Day.CantidadRecibidosBD;

                    Row["Fecha"] = Day.Fecha;
                    Row["SAT"] = CantidadSAT;
                    Row["BD"] = CantidadBD;
                    //2018-05-24 Nuevo campo mes
                    Row["Mes"] = Day.Fecha.ToString("MM");
                    // Aqui la logica y reglas para el negocio
                    Row["Proyecto"] = NameProject;
                    // Example: 10 issued and 5 received on both sides, with AnalisisExecutado
                    // Ambos, gives SAT 15, BD 15 and "OK". The same totals with only Emitidos
                    // analysed fall through to the next branch, because Ambos is required here.
                    if (CantidadSAT == CantidadBD && Day.AnalisisExecutado == Diario.TiposComprobante.Ambos)
                    {
                        Row["Msj"] = "OK";
                    }
                    else if (Day.AnalisisExecutado != Diario.TiposComprobante.Ambos || (CantidadBD > CantidadSAT && Day.MasQuinientos == Diario.TiposComprobante.Ninguno))
                    {
                        // Nothing analysed, or fewer SAT than stored documents on both sides,
                        // gives the plain label. Otherwise, [E] is chosen when only Recibidos was
                        // analysed, or when issued was not updated and has fewer SAT than stored;
                        // failing that, [R] is chosen. When Emitidos or Ambos was analysed, the
                        // [R] test is always true, so this branch always sets a message.
                        if (Day.AnalisisExecutado == Diario.TiposComprobante.Ninguno || (Day.CantidadEmitidosSAT < Day.CantidadEmitidosBD &&
                            Day.CantidadRecibidoSAT < Day.CantidadRecibidosBD))
                        {
                            // Example: Ambos analysed, no MasQuinientos flag, 100 issued and 50
                            // received on SAT against 120 and 60 stored. That gives SAT 150 and BD
                            // 180, both sides short, and this label.
                            Row["Msj"] = "Analizar por Metadatos";
                        }
                        else if ((Day.AnalisisExecutado != Diario.TiposComprobante.Emitidos && Day.AnalisisExecutado != Diario.TiposComprobante.Ambos) ||
                            (Day.Actualizado != Diario.TiposComprobante.Emitidos && Day.Actualizado != Diario.TiposComprobante.Ambos &&
                            Day.CantidadEmitidosSAT < Day.CantidadEmitidosBD))
                            Row["Msj"] = "Analizar por Metadatos [E]";
                        else if (Day.AnalisisExecutado != Diario.TiposComprobante.Recibidos || Day.CantidadRecibidoSAT < Day.CantidadRecibidosBD)
                            Row["Msj"] = "Analizar por Metadatos [R]";
                    }
                    //consolidados500
                    else if (CantidadBD > CantidadSAT && Day.MasQuinientos != Diario.TiposComprobante.Ninguno)
                    {
                        // Example: MasQuinientos Emitidos with 900 issued SAT against 1000 stored
                        // gives "Metadatos[WS] [E]". With MasQuinientos Emitidos and equal issued
                        // counts neither test passes, Msj stays DBNull and Status ends as 0.
                        if (Day.CantidadEmitidosSAT != Day.CantidadEmitidosBD && Day.MasQuinientos != Diario.TiposComprobante.Recibidos)
                            Row["Msj"] = "Metadatos[WS] [E]";
                        else if (Day.MasQuinientos != Diario.TiposComprobante.Emitidos && Day.CantidadRecibidoSAT != Day.CantidadRecibidosBD)
                            Row["Msj"] = "Metadatos[WS] [R]";
                    }
                    //@descargaxWS en algunos casos pueden existir masde 2000 entonces debera analizar
                    else if (CantidadBD < CantidadSAT)
                    {

                        // Both sides short with fewer than 2000 SAT documents in total gives
                        // "Descarga <2000". Otherwise the first short side decides, with "Descarga
                        // por WS" once that type has more than 2000 SAT documents. Example: 3000
                        // issued and 0 received on SAT against 100 issued stored gives "Descarga
                        // por WS [E]", and the test below leaves it, since the gap is 2900.
                        if (Day.CantidadEmitidosSAT > Day.CantidadEmitidosBD && Day.CantidadRecibidoSAT > Day.CantidadRecibidosBD &&
                            (Day.CantidadEmitidosSAT + Day.CantidadRecibidoSAT) < 2000)
                        {
                            Row["Msj"] = "Descarga <2000";
                        }
                        else if (Day.CantidadEmitidosSAT > Day.CantidadEmitidosBD)
                        {
                            Row["Msj"] = (Day.CantidadEmitidosSAT > 2000) ? @"Descarga por WS [E]" : @"Descarga <2000 [E]";
                        }
                        else if (Day.CantidadRecibidoSAT > Day.CantidadRecibidosBD)
                        {
                            Row["Msj"] = (Day.CantidadRecibidoSAT > 2000) ? @"Descarga por WS [R]" : @"Descarga <2000 [R]";
                        }
                       
                        // cuando faltan menos de 2000 uuids se cambia el estatus a descarga por UUID
                        if ((CantidadSAT != 0 && CantidadBD != 0 && (CantidadSAT - CantidadBD) < 2000))
                        {
                            Row["Msj"] = (CantidadSAT - CantidadBD) % 3 == 0 && Day.Actualizado == Diario.TiposComprobante.Ninguno ? @"Analizar por Metadatos" : "Descarga UUID";

                        }
                    }
                    // Status depends on the message alone, so an unset Msj, whose text is empty,
                    // counts as 0.
                    Row["Status"] = (Row["Msj"].ToString() == "OK") ? 1 : 0;
                    DT.Rows.Add(Row);
                }
                // The returned DataSet holds only this table; there is no detail table or
                // relation, unlike generarRecomendaciones.
                return new DataSet() { Tables = { DT } };
            }
            catch (Exception e)
            {
                throw new Exception(String.Format(e.Message));
            }
        }



        /// <summary>
        /// Builds two tables. DT has one labelled row per day and an empty Accion column. DT2 has
        /// the four per-type counts, a sentence describing MasQuinientos and the flag's number in
        /// "+500". The branching matches generarRecomendacionesMultiEmpresa with two exceptions.
        /// Its download labels read "Descarga +500" where that method writes "Descarga &lt;2000".
        /// Its final override always writes "Descarga UUID" without the divisible-by-3 test.
        /// </summary>
        private DataSet generarRecomendaciones(List<Diario> _Datos)
        {
            try
            {
                DataTable DT = new DataTable();
                DT.Columns.Add("Fecha", typeof(DateTime));
                DT.Columns.Add("SAT", typeof(Int32));
                DT.Columns.Add("BD", typeof(Int32));
                DT.Columns.Add("Status", typeof(Int32));
                DT.Columns.Add("Mes", typeof(String));
                DT.Columns.Add("Msj", typeof(String));
                DT.Columns.Add("Accion", typeof(String));

                DataTable DT2 = new DataTable();
                DT2.Columns.Add("Fecha", typeof(DateTime));
                DT2.Columns.Add("EmitidoSAT", typeof(Int32));
                DT2.Columns.Add("RecibidoSAT", typeof(Int32));
                DT2.Columns.Add("EmitidosBD", typeof(Int32));
                DT2.Columns.Add("RecibidosBD", typeof(Int32));
                DT2.Columns.Add("Msj5");
                DT2.Columns.Add("+500", typeof(Int16));

                foreach (Diario Day in _Datos)
                {
                    DataRow Row = DT.NewRow();
                    DataRow Row2 = DT2.NewRow();

                    Row2["Fecha"] = Day.Fecha;
                    Row2["EmitidoSAT"] = Day.CantidadEmitidosSAT;
                    Row2["RecibidoSAT"] = Day.CantidadRecibidoSAT;
                    Row2["EmitidosBD"] = Day.CantidadEmitidosBD;
                    Row2["RecibidosBD"] = Day.CantidadRecibidosBD;
                    // Maps the flag to text: Ninguno to empty, Emitidos and Recibidos to their own
                    // sentence, and Ambos, the only value left, to the combined sentence.
                    Row2["Msj5"] = (Day.MasQuinientos == Diario.TiposComprobante.Ninguno) ? "" : Day.MasQuinientos == Diario.TiposComprobante.Emitidos ? "Análisis de Emitidos supero más de 500 comprobantes en un segundo." : Day.MasQuinientos == Diario.TiposComprobante.Recibidos ? "Análisis de Recibidos supero más de 500 comprobantes en un segundo." : "Análisis de Emitidos y Recibidos superaron más de 500 comprobantes en un segundo.";
                    // Stores the flag's numeric value, from 0 for Ninguno to 3 for Ambos.
                    Row2["+500"] = (Int32)Day.MasQuinientos;
                    DT2.Rows.Add(Row2);

                    Int32 CantidadSAT = Day.CantidadEmitidosSAT + Day.CantidadRecibidoSAT;
                    Int32 CantidadBD = Day.CantidadEmitidosBD + Day.CantidadRecibidosBD;

                    Row["Fecha"] = Day.Fecha;
                    Row["SAT"] = CantidadSAT;
                    Row["BD"] = CantidadBD;
                    Row["Mes"] = Day.Fecha.ToString("MM");
                    // Aqui la logica y reglas para el negocio
                    if (CantidadSAT == CantidadBD && Day.AnalisisExecutado == Diario.TiposComprobante.Ambos)
                    {
                        Row["Msj"] = "OK";
                    }
                    else if (Day.AnalisisExecutado != Diario.TiposComprobante.Ambos || (CantidadBD > CantidadSAT && Day.MasQuinientos == Diario.TiposComprobante.Ninguno))
                    {
                        // Makes the same sub-choice as in generarRecomendacionesMultiEmpresa, so
                        // this branch always ends with one of the three Metadatos labels.
                        if (Day.AnalisisExecutado == Diario.TiposComprobante.Ninguno || (Day.CantidadEmitidosSAT < Day.CantidadEmitidosBD &&
                            Day.CantidadRecibidoSAT < Day.CantidadRecibidosBD))
                            Row["Msj"] = "Analizar por Metadatos";
                        else if ((Day.AnalisisExecutado != Diario.TiposComprobante.Emitidos && Day.AnalisisExecutado != Diario.TiposComprobante.Ambos) ||
                            (Day.Actualizado != Diario.TiposComprobante.Emitidos && Day.Actualizado != Diario.TiposComprobante.Ambos &&
                            Day.CantidadEmitidosSAT < Day.CantidadEmitidosBD))
                            Row["Msj"] = "Analizar por Metadatos [E]";
                        else if (Day.AnalisisExecutado != Diario.TiposComprobante.Recibidos || Day.CantidadRecibidoSAT < Day.CantidadRecibidosBD)
                            Row["Msj"] = "Analizar por Metadatos [R]";
                    }
                    else if (CantidadBD > CantidadSAT && Day.MasQuinientos != Diario.TiposComprobante.Ninguno)
                    {
                        // As in the multi-company builder, Msj can stay DBNull here when the
                        // flagged side's counts agree, which leaves Status at 0.
                        if (Day.CantidadEmitidosSAT != Day.CantidadEmitidosBD && Day.MasQuinientos != Diario.TiposComprobante.Recibidos)
                            Row["Msj"] = "Metadatos[WS] [E]";
                        else if (Day.MasQuinientos != Diario.TiposComprobante.Emitidos && Day.CantidadRecibidoSAT != Day.CantidadRecibidosBD)
                            Row["Msj"] = "Metadatos[WS] [R]";
                    }
                    else if (CantidadBD < CantidadSAT)
                    {
                        // Example, with Ambos analysed: 1200 issued and 600 received on SAT
                        // against 1000 and 500 stored first gets "Descarga +500", since both sides
                        // are short and the 1800 total is under 2000. The override below then
                        // turns it into "Descarga UUID", because the gap is 300.
                        if (Day.CantidadEmitidosSAT > Day.CantidadEmitidosBD && Day.CantidadRecibidoSAT > Day.CantidadRecibidosBD && (Day.CantidadEmitidosSAT + Day.CantidadRecibidoSAT) < 2000)
                            Row["Msj"] = "Descarga +500";
                        else if (Day.CantidadEmitidosSAT > Day.CantidadEmitidosBD)
                            Row["Msj"] = (Day.CantidadEmitidosSAT > 2000) ? @"Descarga por WS [E]" : @"Descarga +500 [E]";
                        else if (Day.CantidadRecibidoSAT > Day.CantidadRecibidosBD)
                            Row["Msj"] = (Day.CantidadRecibidoSAT > 2000) ? @"Descarga por WS [R]" : @"Descarga +500 [R]";

                        // Replaces any download label whenever both totals are nonzero and SAT
                        // exceeds stored by fewer than 2000. Example: 600 issued SAT against 500
                        // stored first gets "Descarga +500 [E]" and ends as "Descarga UUID".
                        if (CantidadSAT != 0 && CantidadBD != 0 && (CantidadSAT - CantidadBD) < 2000)
                            Row["Msj"] = "Descarga UUID";
                    }

                    Row["Status"] = (Row["Msj"].ToString() == "OK") ? 1 : 0;
                    Row["Accion"] = "";

                    DT.Rows.Add(Row);
                }

                DataSet DS = new DataSet() { Tables = { DT, DT2 } };
                // Ties each DT row to the DT2 rows with the same Fecha. Passing false skips
                // creating constraints, so no unique key is put on DT.Fecha and duplicate dates do
                // not raise.
                DataRelation DR = new System.Data.DataRelation("Detalles", DT.Columns["Fecha"], DT2.Columns["Fecha"], false);
                DS.Relations.Add(DR);

                return DS;
            }
            catch (Exception e)
            {
                throw new Exception(String.Format(e.Message));
            }
        }

        //2019-04-09
        private DataSet generarRecomendacioneswithacciones(List<Diario> _Datos)
        {
            // Builds tables named "Encabezado" and "Detalle" with one row each per day. Status is
            // 1 whenever the SAT and stored totals are equal, whatever the analysis flags say, so
            // an untouched day with 0 on both sides also gets 1. No message or flag columns are
            // produced.
            try
            {
                DataTable DT = new DataTable("Encabezado");
                DT.Columns.Add("Fecha", typeof(DateTime));
                DT.Columns.Add("SAT", typeof(Int32));
                DT.Columns.Add("BD", typeof(Int32));
                DT.Columns.Add("Status", typeof(Int32));
                DT.Columns.Add("Mes", typeof(String));

                DataTable DT2 = new DataTable("Detalle");
                DT2.Columns.Add("Fecha", typeof(DateTime));
                DT2.Columns.Add("EmitidoSAT", typeof(Int32));
                DT2.Columns.Add("RecibidoSAT", typeof(Int32));
                DT2.Columns.Add("EmitidosBD", typeof(Int32));
                DT2.Columns.Add("RecibidosBD", typeof(Int32));

                foreach (Diario Day in _Datos)
                {
                    DataRow Row = DT.NewRow();
                    Int32 CantidadSAT = Day.CantidadEmitidosSAT + Day.CantidadRecibidoSAT;
                    Int32 CantidadBD = Day.CantidadEmitidosBD + Day.CantidadRecibidosBD;

                    Row["Fecha"] = Day.Fecha;
                    Row["SAT"] = CantidadSAT;
                    Row["BD"] = CantidadBD;
                    //2018-05-24
                    Row["Mes"] = Day.Fecha.ToString("MM");
                    // The only rule in this builder is equality of the totals. Example: 12 issued
                    // SAT and 3 received SAT against 15 issued stored gives 15 against 15 and
                    // Status 1, even though the per-type counts differ.
                    Row["Status"] = (CantidadSAT == CantidadBD) ? 1 : 0;
                    DT.Rows.Add(Row);

                    DataRow Row2 = DT2.NewRow();
                    Row2["Fecha"] = Day.Fecha;
                    Row2["EmitidoSAT"] = Day.CantidadEmitidosSAT;
                    Row2["RecibidoSAT"] = Day.CantidadRecibidoSAT;
                    Row2["EmitidosBD"] = Day.CantidadEmitidosBD;
                    Row2["RecibidosBD"] = Day.CantidadRecibidosBD;
                    DT2.Rows.Add(Row2);
                }
                DataSet DS = new DataSet() { Tables = { DT, DT2 } };
                // Uses the same constraint-free Fecha relation as generarRecomendaciones, so each
                // header day leads to its per-type counts.
                DataRelation DR = new System.Data.DataRelation("Detalles", DT.Columns["Fecha"], DT2.Columns["Fecha"], false);
                DS.Relations.Add(DR);

                return DS;
            }
            catch (Exception e)
            {
                throw new Exception(String.Format(e.Message));
            }
        }



        /// <summary>
        /// Produces one Diario per day of month mes in anio, or of the whole year when mes is 0,
        /// filled in three passes. Book rows from CLS_SatCfdiDiario_BAL for the same range set the
        /// ...SAT counts and flags. Then two grouped gMaestrasat queries through the system
        /// connection set the issued and received ...BD counts. Failures are rethrown with the
        /// inner stack trace rather than the message, under a "Consultar: " prefix.
        /// </summary>
        public List<Diario> GetData(Int32 mes, Int32 anio, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                DateTime _fecha;
                List<Diario> Datos = new List<Diario>();
                Int32 diasdelmes;
                // creo fechas del mes completo o del año del 1 enero al 31 diciembre
                if (mes != 0)
                {
                    _fecha = new DateTime(anio, mes, 1);
                    diasdelmes = DateTime.DaysInMonth(anio, mes);
                }
                else // consultando todo el año
                {
                    diasdelmes = 0;
                    _fecha = new DateTime(anio, 1, 1);
                    // Sums the twelve month lengths, giving 365 or 366; for 2020 the total is 366.
                    for (Int32 i = 1; i <= 12; i++) // cuento cuantos días tiene el año
                        diasdelmes += DateTime.DaysInMonth(anio, i);
                }
                // fechas
                for (Int32 i = 0; i < diasdelmes; i++)
                {
                    // Consecutive midnight dates from the first of the month, or from January 1,
                    // so each day's list position equals its offset from the start.
                    Datos.Add(new Diario(_fecha));
                    _fecha = _fecha.AddDays(1);
                }
                // Progress goes to CallBack before the book read and again before the stored-count
                // queries. A null CallBack throws here, before any database access.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "CFDI SAT",
                    MssgDet = "Consultando en base al cfdi diario."
                });

                // Del cfdi diario
                var CFDIDiarioBLL = new SATProcessCore.BusinessLayer.SATWSProcess.CLS_SatCfdiDiario_BAL("");
                // The requested range matches the day list exactly: the whole month, or January 1
                // through December 31.
                var CFDIDiario = ((mes != 0) ? CFDIDiarioBLL.GetEntityObjectByRank(new DateTime(anio, mes, 1), new DateTime(anio, mes, DateTime.DaysInMonth(anio, mes))) :
                    CFDIDiarioBLL.GetEntityObjectByRank(new DateTime(anio, 1, 1), new DateTime(anio, 12, 31)));

                // Each book row updates the Diario with the same Fecha. Its Cantidad goes to the
                // issued or received SAT count, and each flag becomes that row's type, or Ambos
                // when the other type was already set. Any TipoComprobante other than Emitidos is
                // treated as received. Example: an Emitidos row followed by a Recibidos row leaves
                // AnalisisExecutado as Ambos. A later duplicate row of one type overwrites the
                // count and turns Ambos back into that single type.
                foreach (var item in CFDIDiario)
                {
                    if (item.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                    {
                        // Find returns null when no Diario has exactly this Fecha, for instance a
                        // value with a time part. The assignment then throws
                        // NullReferenceException, which ends the whole call.
                        Datos.Find(x => x.Fecha == item.Fecha).CantidadEmitidosSAT = item.Cantidad;
                        if (item.MasQuinientos)
                            Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos = (Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                        if (item.Actualizado)
                            Datos.Find(x => x.Fecha == item.Fecha).Actualizado = (Datos.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                        Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = (Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                    }
                    else
                    {
                        Datos.Find(x => x.Fecha == item.Fecha).CantidadRecibidoSAT = item.Cantidad;
                        if (item.MasQuinientos)
                            Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos = (Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                        if (item.Actualizado)
                            Datos.Find(x => x.Fecha == item.Fecha).Actualizado = (Datos.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                        Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = (Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                    }
                }

                // del ebook
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL BCOMPANIA = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo COMPANIA = BCOMPANIA.GetCompaniaInfo();
                // The company record supplies the RFC that both stored-count queries filter on, so
                // the method stops here, before querying, when it is missing.
                if (COMPANIA == null)
                    throw new Exception("Falta configurar los datos de la empresa");

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "CFDI en el sistema.",
                    MssgDet = "Consultando los CFDI ya en el sistema."
                });

                String Query;
                String QueryB;
                // With a month given, the bounds are built from unpadded numbers. Example: anio
                // 2019 and mes 4 give '2019-4-01' and '2019-4-30'.
                if (mes != 0) /// si es mayor a 0, es un mes en especifico
                {
                    // Counts stored documents per day whose trimmed emitter RFC equals the company
                    // RFC. It keeps only NUM_DOC > 0 and a UUIDSAT of exactly 36 characters.
                    // Single quotes in the RFC are doubled so the value stays inside the SQL
                    // literal.
                    Query = String.Format(@"select Convert(date,FechaFacturacionSAT) as Fecha,
                        count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between
                        '{0}-{1}-01' and '{0}-{1}-{2}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCEmisorSAT)) = '{3}'
                        group by (Convert(date,FechaFacturacionSAT)) order by fecha",anio, mes, DateTime.DaysInMonth(anio, mes), COMPANIA.Rfc.Trim().Replace("'", "''"));
                    // Counts documents received by the company whose emitter is not the company
                    // itself. A document the company issued to itself is therefore counted once,
                    // as issued.
                    QueryB = String.Format(@"select Convert(date,FechaFacturacionSAT) as Fecha, 
                        count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between
                        '{0}-{1}-01' and '{0}-{1}-{2}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCReceptorSAT)) = '{3}' and
                         ltrim(rtrim(RFCEmisorSAT)) <> '{3}'
                        group by (Convert(date,FechaFacturacionSAT)) order by fecha", anio, mes, DateTime.DaysInMonth(anio, mes),COMPANIA.Rfc.Replace("'", "''"));
                }
                else
                {
                    Query = String.Format(@"select Convert(date,FechaFacturacionSAT) as Fecha, 
                        count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between 
                        '{0}-01-01' and '{0}-12-31' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCEmisorSAT)) = ltrim(rtrim('{1}')) 
                        group by (Convert(date,FechaFacturacionSAT)) order by fecha", anio, COMPANIA.Rfc.Replace("'", "''"));
                    QueryB = String.Format(@"select Convert(date,FechaFacturacionSAT) as Fecha, 
                        count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between 
                        '{0}-01-01' and '{0}-12-31' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCReceptorSAT)) = '{1}' and
                          ltrim(rtrim(RFCEmisorSAT)) <> '{1}'
                        group by (Convert(date,FechaFacturacionSAT)) order by fecha", anio, COMPANIA.Rfc.Trim().Replace("'", "''"));
                }
               
                // Each returned day overwrites that day's stored issued count. Days without
                // documents return no row and keep 0. diasdelmes is reused here to hold the count,
                // not a number of days.
                foreach (DataRow row in LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString).Rows)
                {
                    _fecha = Convert.ToDateTime(row["Fecha"]);
                    diasdelmes = Convert.ToInt32(row["cantidad"]);
                    Datos.Find(x => x.Fecha == _fecha).CantidadEmitidosBD = diasdelmes;
                }
                foreach (DataRow row in LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(QueryB, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString).Rows)
                {
                    _fecha = Convert.ToDateTime(row["Fecha"]);
                    diasdelmes = Convert.ToInt32(row["cantidad"]);
                    Datos.Find(x => x.Fecha == _fecha).CantidadRecibidosBD = diasdelmes;
                }
                return Datos;
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("Consultar: {0}", e.StackTrace));
            }
        }



        /// <summary>
        /// Runs the same three passes as GetData, with two differences. Book rows come from
        /// CLS_SatCfdiDiario_BAL.GetEntityObjectByRankandProject, and the gMaestrasat counts are
        /// read through builderconnection instead of the system connection. The RFC still comes
        /// from a CLS_CompaniaBAL created without arguments, whatever database builderconnection
        /// points to.
        /// </summary>
        public List<Diario> GetDatabyproject(Int32 mes, Int32 anio, string builderconnection, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                DateTime _fecha;
                List<Diario> Datos = new List<Diario>();
                Int32 diasdelmes;
                // creo fechas del mes completo o del año del 1 enero al 31 diciembre
                if (mes != 0)
                {
                    _fecha = new DateTime(anio, mes, 1);
                    diasdelmes = DateTime.DaysInMonth(anio, mes);
                }
                else // consultando todo el año
                {
                    diasdelmes = 0;
                    _fecha = new DateTime(anio, 1, 1);
                    for (Int32 i = 1; i <= 12; i++) // cuento cuantos días tiene el año
                        diasdelmes += DateTime.DaysInMonth(anio, i);
                }
                // fechas
                for (Int32 i = 0; i < diasdelmes; i++)
                {
                    Datos.Add(new Diario(_fecha));
                    _fecha = _fecha.AddDays(1);
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "CFDI SAT",
                    MssgDet = "Consultando en base al cfdi diario."
                });

                // Del cfdi diario
                var CFDIDiarioBLL = new SATProcessCore.BusinessLayer.SATWSProcess.CLS_SatCfdiDiario_BAL("");
                // Asks for the same whole-month or whole-year range as the day list, but from the
                // database in builderconnection.
                var CFDIDiario = ((mes != 0) ? CFDIDiarioBLL.GetEntityObjectByRankandProject(new DateTime(anio, mes, 1), new DateTime(anio, mes, DateTime.DaysInMonth(anio, mes)), builderconnection) :
                    CFDIDiarioBLL.GetEntityObjectByRankandProject(new DateTime(anio, 1, 1), new DateTime(anio, 12, 31), builderconnection));

                foreach (CLS_SatCfdiDiarioInfo item in CFDIDiario)
                {
                    if (item.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                    {
                        Datos.Find(x => x.Fecha == item.Fecha).CantidadEmitidosSAT = item.Cantidad;
                        if (item.MasQuinientos)
                            Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos = (Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                        if (item.Actualizado)
                            Datos.Find(x => x.Fecha == item.Fecha).Actualizado = (Datos.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                        Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = (Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                    }
                    else
                    {
                        Datos.Find(x => x.Fecha == item.Fecha).CantidadRecibidoSAT = item.Cantidad;
                        if (item.MasQuinientos)
                            Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos = (Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                        if (item.Actualizado)
                            Datos.Find(x => x.Fecha == item.Fecha).Actualizado = (Datos.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                        Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = (Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                    }
                }

                // del ebook
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL BCOMPANIA = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo COMPANIA = BCOMPANIA.GetCompaniaInfo();
                if (COMPANIA == null)
                    throw new Exception("Falta configurar los datos de la empresa");

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "CFDI en el sistema.",
                    MssgDet = "Consultando los CFDI ya en el sistema."
                });

                String Query;
                String QueryB;
                if (mes != 0) /// si es mayor a 0, es un mes en especifico
                {
                    Query = String.Format(@"select Convert(date,FechaFacturacionSAT) as Fecha,
                        count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between
                        '{0}-{1}-01' and '{0}-{1}-{2}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCEmisorSAT)) = '{3}'
                        group by (Convert(date,FechaFacturacionSAT)) order by fecha", anio, mes, DateTime.DaysInMonth(anio, mes), COMPANIA.Rfc.Trim().Replace("'", "''"));
                    QueryB = String.Format(@"select Convert(date,FechaFacturacionSAT) as Fecha, 
                        count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between
                        '{0}-{1}-01' and '{0}-{1}-{2}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCReceptorSAT)) = '{3}' and
                         ltrim(rtrim(RFCEmisorSAT)) <> '{3}'
                        group by (Convert(date,FechaFacturacionSAT)) order by fecha", anio, mes, DateTime.DaysInMonth(anio, mes), COMPANIA.Rfc.Replace("'", "''"));

                }
                else
                {
                    Query = String.Format(@"select Convert(date,FechaFacturacionSAT) as Fecha, 
                        count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between 
                        '{0}-01-01' and '{0}-12-31' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCEmisorSAT)) = ltrim(rtrim('{1}')) 
                        group by (Convert(date,FechaFacturacionSAT)) order by fecha", anio, COMPANIA.Rfc.Replace("'", "''"));
                    QueryB = String.Format(@"select Convert(date,FechaFacturacionSAT) as Fecha, 
                        count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between 
                        '{0}-01-01' and '{0}-12-31' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCReceptorSAT)) = '{1}' and
                          ltrim(rtrim(RFCEmisorSAT)) <> '{1}'
                        group by (Convert(date,FechaFacturacionSAT)) order by fecha", anio, COMPANIA.Rfc.Trim().Replace("'", "''"));
                }
                
                // Unlike GetData, both count queries run against builderconnection; each row
                // overwrites the matching day's count, and days without documents keep 0.
                foreach (DataRow row in LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query, builderconnection).Rows)
                {
                    _fecha = Convert.ToDateTime(row["Fecha"]);
                    diasdelmes = Convert.ToInt32(row["cantidad"]);
                    Datos.Find(x => x.Fecha == _fecha).CantidadEmitidosBD = diasdelmes;
                }
                foreach (DataRow row in LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(QueryB, builderconnection).Rows)
                {
                    _fecha = Convert.ToDateTime(row["Fecha"]);
                    diasdelmes = Convert.ToInt32(row["cantidad"]);
                    Datos.Find(x => x.Fecha == _fecha).CantidadRecibidosBD = diasdelmes;
                }
                return Datos;
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("Consultar: {0}", e.StackTrace));
            }
        }



        /// <summary>
        /// Expands any pair of dates into one Diario per day, inclusive at both ends, then fills
        /// the days as GetDatabyproject does, through builderconnection. Example: 2019-01-30 18:00
        /// to 2019-02-02 08:00 gives d1 2019-01-30, d2 2019-02-02, difdias of 3 days and four
        /// entries. If fechafinal falls before fechainicial the day count is negative, and the list
        /// stays empty.
        /// </summary>
        public List<Diario> GetDatabyprojectandfechas(DateTime fechainicial, DateTime fechafinal, string builderconnection, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                List<Diario> Datos = new List<Diario>();
               //para sacar el rango de fechas por dia

                var d1 = new DateTime(fechainicial.Year, fechainicial.Month, fechainicial.Day);
                // Rebuilding the dates from year, month and day drops the time, so the list holds
                // midnight dates that the Fecha lookups can match.
                var d2 = new DateTime(fechafinal.Year, fechafinal.Month, fechafinal.Day);

                DateTime _fecha = d1;
                TimeSpan difdias = d2 - d1;
                for (int i = 0; i <= difdias.Days; i++)
                {
                    Datos.Add(new Diario(_fecha));
                    _fecha = _fecha.AddDays(1);
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "CFDI SAT",
                    MssgDet = "Consultando en base al cfdi diario."
                });

                // Del cfdi diario
                var CFDIDiarioBLL = new SATProcessCore.BusinessLayer.SATWSProcess.CLS_SatCfdiDiario_BAL("");
                // Covers the same days as the list, because it uses the same midnight d1 and d2.
                var CFDIDiario = CFDIDiarioBLL.GetEntityObjectByRankandProject(d1, d2, builderconnection);

                foreach (var item in CFDIDiario)
                {
                    if (item.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                    {
                        Datos.Find(x => x.Fecha == item.Fecha).CantidadEmitidosSAT = item.Cantidad;
                        if (item.MasQuinientos)
                            Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos = (Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                        if (item.Actualizado)
                            Datos.Find(x => x.Fecha == item.Fecha).Actualizado = (Datos.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                        Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = (Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                    }
                    else
                    {
                        Datos.Find(x => x.Fecha == item.Fecha).CantidadRecibidoSAT = item.Cantidad;
                        if (item.MasQuinientos)
                            Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos = (Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                        if (item.Actualizado)
                            Datos.Find(x => x.Fecha == item.Fecha).Actualizado = (Datos.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                        Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = (Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                    }
                }

                // del ebook
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL BCOMPANIA = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo COMPANIA = BCOMPANIA.GetCompaniaInfo();
                if (COMPANIA == null)
                    throw new Exception("Falta configurar los datos de la empresa");

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "CFDI en el sistema.",
                    MssgDet = "Consultando los CFDI ya en el sistema."
                });

                String Query;
                String QueryB;
               // The bounds come from d1 and d2 as yyyy-MM-dd, so they are always zero-padded, for
               // example '2019-01-30'.
               Query = String.Format(@"select Convert(date,FechaFacturacionSAT) as Fecha,
                        count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between 
                        '{0}' and '{1}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCEmisorSAT)) = ltrim(rtrim('{2}')) 
                        group by (Convert(date,FechaFacturacionSAT)) order by fecha", d1.ToString("yyyy-MM-dd"), d2.ToString("yyyy-MM-dd"), COMPANIA.Rfc.Replace("'", "''"));
                    QueryB = String.Format(@"select Convert(date,FechaFacturacionSAT) as Fecha, 
                        count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between 
                        '{0}' and '{1}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCReceptorSAT)) = '{2}' and ltrim(rtrim(RFCEmisorSAT)) <> '{2}'
                        group by (Convert(date,FechaFacturacionSAT)) order by fecha", d1.ToString("yyyy-MM-dd"), d2.ToString("yyyy-MM-dd"),COMPANIA.Rfc.Trim().Replace("'", "''"));
               
                foreach (DataRow row in LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query, builderconnection).Rows)
                {
                    _fecha = Convert.ToDateTime(row["Fecha"]);
                    int fechacontador = Convert.ToInt32(row["cantidad"]);
                    Datos.Find(x => x.Fecha == _fecha).CantidadEmitidosBD = fechacontador;
                }
                foreach (DataRow row in LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(QueryB, builderconnection).Rows)
                {
                    _fecha = Convert.ToDateTime(row["Fecha"]);
                    int fechacontador = Convert.ToInt32(row["cantidad"]);
                    Datos.Find(x => x.Fecha == _fecha).CantidadRecibidosBD = fechacontador;
                }
                return Datos;
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("Consultar: {0}", e.StackTrace));
            }
        }

        /// <summary>
        /// Builds the comparison for one RFC across several years, in the database given by
        /// ConeccionSucursales. The day list runs from January 1 of anioinicio, or from October 1
        /// of the year before when aux is set, through the last day of mesfinal in aniofin. The
        /// book and gMaestrasat queries start at mesinicial of anioinicio, so earlier days just
        /// keep zero counts.
        /// </summary>
        public List<Diario> GetDataMultiEmp(Int32 mesinicial, Int32 mesfinal, Int32 anioinicio, Int32 aniofin, CLS_BackgroundCallBack CallBack, string rfc, string ConeccionSucursales, bool aux = false)
        {
            try
            {
                DateTime _fecha;
                List<Diario> Datos = new List<Diario>();
                Int32 diasdelmes = 0;
                // con aux se inicia desde el 1 de octubre del año anterior
                if (aux)
                {
                    _fecha = new DateTime(anioinicio - 1, 10, 1);
                    // Days from October 1 of the previous year up to January 1, which is 31 + 30 +
                    // 31 = 92 in any year.
                    diasdelmes = (new DateTime(anioinicio, 1, 1) - _fecha).Days;
                }
                else
                    _fecha = new DateTime(anioinicio, 1, 1);

                // cuento los días de los años, el último año hasta el mes final
                for (Int32 anio = anioinicio; anio <= aniofin; anio++)
                {
                    // Full years count twelve months and the final year only up to mesfinal.
                    // Example: anioinicio 2019, aniofin 2020, mesfinal 3 and aux true give 92 +
                    // 365 + 91 = 548 days, from 2018-10-01 through 2020-03-31.
                    Int32 meses = (anio == aniofin) ? mesfinal : 12;
                    for (Int32 i = 1; i <= meses; i++)
                        diasdelmes += DateTime.DaysInMonth(anio, i);
                }
                // fechas
                for (Int32 i = 0; i < diasdelmes; i++)
                {
                    Datos.Add(new Diario(_fecha));
                    _fecha = _fecha.AddDays(1);
                }
                // The message carries the rfc so progress can be told apart per company. A null
                // CallBack throws before any database read.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "CFDI SAT - " + rfc,
                    MssgDet = "Consultando en base al cfdi diario. "
                });

                // Del cfdi diario
                var CFDIDiarioBLL = new SATProcessCore.BusinessLayer.SATWSProcess.CLS_SatCfdiDiario_BAL("");
                // The book range runs from mesinicial of anioinicio to the last day of mesfinal in
                // aniofin, and is read through ConeccionSucursales. It always lies inside the day
                // list, since the list starts on or before January 1 of anioinicio.
                var CFDIDiario = CFDIDiarioBLL.GetEntityObjectByRankMultiEmpresa(new DateTime(anioinicio, mesinicial, 1), new DateTime(aniofin, mesfinal, DateTime.DaysInMonth(aniofin, mesfinal)), ConeccionSucursales);

                foreach (var item in CFDIDiario)
                {
                    if (item.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                    {
                        Datos.Find(x => x.Fecha == item.Fecha).CantidadEmitidosSAT = item.Cantidad;
                        if (item.MasQuinientos)
                            Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos = (Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                        if (item.Actualizado)
                            Datos.Find(x => x.Fecha == item.Fecha).Actualizado = (Datos.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                        Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = (Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos);
                    }
                    else
                    {
                        Datos.Find(x => x.Fecha == item.Fecha).CantidadRecibidoSAT = item.Cantidad;
                        if (item.MasQuinientos)
                            Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos = (Datos.Find(x => x.Fecha == item.Fecha).MasQuinientos == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                        if (item.Actualizado)
                            Datos.Find(x => x.Fecha == item.Fecha).Actualizado = (Datos.Find(x => x.Fecha == item.Fecha).Actualizado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                        Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado = (Datos.Find(x => x.Fecha == item.Fecha).AnalisisExecutado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos);
                    }
                }

                // del ebook
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL BCOMPANIA = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                // Only checks that company data exists; the queries below use the rfc argument
                // instead of the company's RFC.
                if (BCOMPANIA.GetCompaniaInfo() == null)
                    throw new Exception("Falta configurar los datos de la empresa");

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "CFDI en el sistema - " + rfc,
                    MssgDet = "Consultando los CFDI ya en el sistema. "
                });

                // Quotes are doubled for the SQL literal, and a null rfc becomes an empty string
                // instead of failing on Replace.
                string rfcSql = (rfc ?? "").Replace("'", "''");
                // Example: anioinicio 2019, mesinicial 4, aniofin 2020 and mesfinal 3 give bounds
                // '2019-4-01' and '2020-3-31'.
                String Query = String.Format(@"select Convert(date,FechaFacturacionSAT) as Fecha,
                        count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between
                        '{0}-{1}-01' and '{2}-{3}-{4}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCEmisorSAT)) = '{5}'
                        group by (Convert(date,FechaFacturacionSAT)) order by fecha", anioinicio, mesinicial, aniofin, mesfinal, DateTime.DaysInMonth(aniofin, mesfinal), rfcSql);
                String QueryB = String.Format(@"select Convert(date,FechaFacturacionSAT) as Fecha,
                        count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between
                        '{0}-{1}-01' and '{2}-{3}-{4}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCReceptorSAT)) = '{5}' AND
                        ltrim(rtrim(RFCEmisorSAT)) <> '{5}'
                        group by (Convert(date,FechaFacturacionSAT)) order by fecha", anioinicio, mesinicial, aniofin, mesfinal, DateTime.DaysInMonth(aniofin, mesfinal), rfcSql);

                // Both count queries run on ConeccionSucursales and fall within the same bounds as
                // the book read, so every returned date has a Diario in the list.
                foreach (DataRow row in LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query, ConeccionSucursales).Rows)
                {
                    _fecha = Convert.ToDateTime(row["Fecha"]);
                    int cantidad = Convert.ToInt32(row["cantidad"]);
                    Datos.Find(x => x.Fecha == _fecha).CantidadEmitidosBD = cantidad;
                }
                foreach (DataRow row in LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(QueryB, ConeccionSucursales).Rows)
                {
                    _fecha = Convert.ToDateTime(row["Fecha"]);
                    int cantidad = Convert.ToInt32(row["cantidad"]);
                    Datos.Find(x => x.Fecha == _fecha).CantidadRecibidosBD = cantidad;
                }
                return Datos;
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("GetDataMultiEmp: {0}", e.StackTrace));
            }
        }

        /// <summary>
        /// Finds the DBPROJECTS row whose PROJECTID equals projectID on the corporate connection
        /// and turns it into a project entity with CLS_Project.GetEntityObjectDecrypt. It then
        /// builds a SQL connection string from the entity's Ebook server, user, password and
        /// database. With no matching row, Rows[0] throws and the call fails.
        /// </summary>
        public string getProject(int projectID)
        {
            try
            {
                DataTable dtpro = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM DBPROJECTS WHERE PROJECTID={0}", projectID), LORVAVEX.EVRERA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, 999);
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo project = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetEntityObjectDecrypt(dtpro.Rows[0]);
                return LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase);
            }
            catch (Exception e)
            {
                // Unlike the other methods here, the original exception is kept as InnerException
                // rather than reduced to its message.
                throw new Exception("Error: {0}", e);
            }
        }

        //2019-04-09
        private DataSet generarRecomendacionesWS(List<Diario> _Datos)
        {
            // Produces the same two tables as generarRecomendaciones, without the Accion column
            // and with Msj5 and "+500" left unset, but it uses its own decision tree. A day is OK
            // in two cases. Either the totals match with both sides analysed, or the totals match,
            // both SAT counts are nonzero and at least one side was analysed.
            try
            {
                #region DataTable
                DataTable DT = new DataTable();
                DT.Columns.Add("Fecha", typeof(DateTime));
                DT.Columns.Add("SAT", typeof(Int32));
                DT.Columns.Add("BD", typeof(Int32));
                DT.Columns.Add("Status", typeof(Int32));
                DT.Columns.Add("Mes", typeof(String));
                DT.Columns.Add("Msj");
                #endregion

                #region DataTable2
                DataTable DT2 = new DataTable();
                DT2.Columns.Add("Fecha", typeof(DateTime));
                DT2.Columns.Add("EmitidoSAT", typeof(Int32));
                DT2.Columns.Add("RecibidoSAT", typeof(Int32));
                DT2.Columns.Add("EmitidosBD", typeof(Int32));
                DT2.Columns.Add("RecibidosBD", typeof(Int32));
                DT2.Columns.Add("Msj5");
                DT2.Columns.Add("+500", typeof(Int16));
                #endregion

                foreach (Diario Day in _Datos)
                {
                    DataRow Row = DT.NewRow();
                    DataRow Row2 = DT2.NewRow();

                    #region Row2

                    Row2["Fecha"] = Day.Fecha;
                    Row2["EmitidoSAT"] = Day.CantidadEmitidosSAT;
                    Row2["RecibidoSAT"] = Day.CantidadRecibidoSAT;
                    Row2["EmitidosBD"] = Day.CantidadEmitidosBD;
                    Row2["RecibidosBD"] = Day.CantidadRecibidosBD;
                    DT2.Rows.Add(Row2);
                    #endregion

                    #region Row

                    Int32 CantidadSAT = Day.CantidadEmitidosSAT + Day.CantidadRecibidoSAT;
                    Int32 CantidadBD = Day.CantidadEmitidosBD + Day.CantidadRecibidosBD;

                    Row["Fecha"] = Day.Fecha;
                    Row["SAT"] = CantidadSAT;
                    Row["BD"] = CantidadBD;
                    //2018-05-24
                    Row["Mes"] = Day.Fecha.ToString("MM");
                    // Aqui la logica y reglas para el negocio
                    if (CantidadSAT == CantidadBD && Day.AnalisisExecutado == Diario.TiposComprobante.Ambos)
                    {
                        Row["Msj"] = "OK";
                    }
                    else
                    {
                        // Entered for a day with nothing analysed, a zero SAT count on either
                        // side, or more stored than SAT documents. Because && binds tighter than
                        // ||, the [E] test below reads as: no SAT issued and issued not analysed,
                        // or some SAT received and fewer SAT issued than stored.
                        if (Day.AnalisisExecutado == Diario.TiposComprobante.Ninguno ||
                            Day.CantidadEmitidosSAT == 0 || Day.CantidadRecibidoSAT == 0 || CantidadBD > CantidadSAT)
                        {
                            // Example: Ambos analysed, 0 issued and 40 received on SAT against 5
                            // issued and 40 received stored gives SAT 40, BD 45 and "Metadatos[WS]
                            // [E]" through the second half of this test.
                            if (Day.CantidadEmitidosSAT == 0 && (Day.AnalisisExecutado != Diario.TiposComprobante.Emitidos &&
                                Day.AnalisisExecutado != Diario.TiposComprobante.Ambos)
                                || (Day.CantidadRecibidoSAT != 0 && Day.CantidadEmitidosSAT < Day.CantidadEmitidosBD))
                            {
                                Row["Msj"] = "Metadatos[WS] [E]";
                            }
                            else if (Day.CantidadRecibidoSAT == 0 || (Day.CantidadEmitidosSAT != 0 && Day.CantidadRecibidoSAT < Day.CantidadRecibidosBD))
                            {
                                // Reached when the [E] test fails. A zero SAT received count, or
                                // fewer SAT received than stored while some SAT were issued, gives
                                // [R]. If neither holds, Msj stays DBNull and Status is 0.
                                Row["Msj"] = "Metadatos[WS] [R]";
                            }
                        }
                        //@descargaxWS en algunos casos pueden existir mas de 2000 entonces debera analizar
                        else if (CantidadBD < CantidadSAT)
                        {
                            // Reached only when every earlier test failed, so both SAT counts are
                            // nonzero and some side was analysed; the labels and the 2000
                            // threshold are those of generarRecomendaciones.
                            if (Day.CantidadEmitidosSAT > Day.CantidadEmitidosBD && Day.CantidadRecibidoSAT > Day.CantidadRecibidosBD && (Day.CantidadRecibidoSAT + Day.CantidadEmitidosSAT) < 2000)
                                Row["Msj"] = "Descarga +500";
                            else if (Day.CantidadEmitidosSAT > Day.CantidadEmitidosBD)
                                Row["Msj"] = (Day.CantidadEmitidosSAT > 2000) ? @"Descarga por WS [E]" : @"Descarga +500 [E]";
                            else if (Day.CantidadRecibidoSAT > Day.CantidadRecibidosBD)
                                Row["Msj"] = (Day.CantidadRecibidoSAT > 2000) ? @"Descarga por WS [R]" : @"Descarga +500 [R]";

                            // Unlike the other builders, this override looks at the gap per type:
                            // issued first, then received, each requiring SAT above stored by
                            // fewer than 2000. Example: 2500 issued SAT against 1000 stored, with
                            // received counts equal, first gives "Descarga por WS [E]". Because
                            // the gap is 1500, it then becomes "Descarga UUID [E]".
                            if (CantidadSAT != 0 && CantidadBD != 0)
                                if (Day.CantidadEmitidosSAT > Day.CantidadEmitidosBD && ((Day.CantidadEmitidosSAT - Day.CantidadEmitidosBD) < 2000))
                                    Row["Msj"] = "Descarga UUID [E]";
                                else if (Day.CantidadRecibidoSAT > Day.CantidadRecibidosBD && ((Day.CantidadRecibidoSAT - Day.CantidadRecibidosBD) < 2000))
                                    Row["Msj"] = "Descarga UUID [R]";
                        }
                        else
                            Row["Msj"] = "OK";
                    }

                    // As in the other builders, only the literal "OK" gives Status 1; an unset
                    // message gives 0.
                    Row["Status"] = (Row["Msj"].ToString() == "OK") ? 1 : 0;
                    #endregion

                    DT.Rows.Add(Row);
                }

                DataSet DS = new DataSet() { Tables = { DT, DT2 } };
                // Uses the same constraint-free relation on Fecha as generarRecomendaciones,
                // linking each labelled day to its per-type counts.
                DataRelation DR = new System.Data.DataRelation("Detalles", DT.Columns["Fecha"], DT2.Columns["Fecha"], false);
                DS.Relations.Add(DR);

                return DS;
            }
            catch (Exception e)
            {
                throw new Exception(String.Format(e.Message));
            }
        }

        #endregion //Methods Privados
    }
}
