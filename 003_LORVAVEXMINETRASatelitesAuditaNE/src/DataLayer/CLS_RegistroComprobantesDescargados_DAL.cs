/*
 * Reads and writes day-by-day download records kept in the "RegistroDescargadosSAT" book, and runs
 * report queries over the SAT process tables. Every entity method first asks CLS_MAESTRA for the
 * book's physical table name, then builds SQL text with string.Format, runs it through SqlHelper
 * and maps rows back with GetEntityObject(DataRow). Records are removed by negating NUM_DOC rather
 * than deleting them, and every entity read filters NUM_DOC > 0, so removed rows drop out of all
 * lookups. ConnectionString must hold a value before any call; the constructor fills it from
 * CONFIG only when that setting is non-empty.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text.RegularExpressions;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Common;

using System.Data.SqlClient;

using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public class CLS_RegistroComprobantesDescargados_DAL
    {
        /// <summary>
        /// Book key passed to GetHeaderTableName and to the Functions insert and update helpers;
        /// the physical table name is resolved from it on each call.
        /// </summary>
        public const string BookName = "RegistroDescargadosSAT";
        /// <summary>
        /// Created once in the constructor and used only by GetCancelledResults, which takes the
        /// gMaestraSAT book name from it and resolves that book's table through m_dbMaestra_DAL.
        /// </summary>
        private CLS_gMaestraSAT_DAL m_gMaestraSAT_DAL;
        private CLS_MAESTRA m_dbMaestra_DAL;

        public CLS_RegistroComprobantesDescargados_DAL()
        {
            // When the configured connection string is null or empty, ConnectionString stays null
            // until a caller assigns it.
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                ConnectionString = CONFIG.SystemConnectionString;
            }
            if (m_gMaestraSAT_DAL == null) m_gMaestraSAT_DAL = new CLS_gMaestraSAT_DAL();
            if (m_dbMaestra_DAL == null) m_dbMaestra_DAL = new CLS_MAESTRA();
        }

        #region Properties

        public string ConnectionString { get; set; }

        #endregion

        #region Methods

        #region Retrieve entity/entities methods

        /// <summary>
        /// Sets only the fields whose columns are not DBNull, so the others keep the entity's
        /// defaults. Any failure, such as a missing column or a non-numeric value, is rethrown as a
        /// plain Exception that carries only the original message.
        /// </summary>
        public CLS_RegistroComprobantesDescargados GetEntityObject(DataRow row)
        {
            CLS_RegistroComprobantesDescargados info = new CLS_RegistroComprobantesDescargados();
            try
            {
                if (row["NUM_DOC"] != DBNull.Value) info.Id = Convert.ToInt32(row["NUM_DOC"]);
                if (row["ANIO"] != DBNull.Value) info.Año = Convert.ToInt32(row["ANIO"]);
                if (row["MES"] != DBNull.Value) info.Mes = Convert.ToInt32(row["MES"]);
                if (row["DIA"] != DBNull.Value) info.Dia = Convert.ToInt32(row["DIA"]);
                if (row["TOTAL"] != DBNull.Value) info.TotalComprobantes = Convert.ToInt32(row["TOTAL"]);
                // Only a stored 1 means downloaded; 0, 2 or any other number gives false.
                if (row["DOWNLOADED"] != DBNull.Value) info.Descargado = Convert.ToInt32(row["DOWNLOADED"]) == 1;
                // Empty LASTDATE text becomes DateTime.MinValue, which matches Insert and Update
                // writing an empty string for MinValue; a DBNull leaves the property at its
                // default.
                if (row["LASTDATE"] != DBNull.Value) 
                {
                    if (!string.IsNullOrEmpty(row["LASTDATE"].ToString()))
                    {
                        info.FechaUltimoComprobante = Convert.ToDateTime(row["LASTDATE"]);
                    }
                    else
                    {
                        info.FechaUltimoComprobante = DateTime.MinValue;
                    }
                }
                if (row["SERIEFOLIO"] != DBNull.Value) info.SerieFolio = row["SERIEFOLIO"].ToString();
                if (row["TipoComprobante"] != DBNull.Value) info.TipoComprobante = row["TipoComprobante"].ToString();

                return info;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns null when the book has no table name or no live row matches. Because of the
        /// num_doc &gt; 0 filter, a soft-deleted record (stored as -id) also gives null.
        /// </summary>
        public CLS_RegistroComprobantesDescargados GetEntityObject(int id)
        {
            try
            {
                CLS_RegistroComprobantesDescargados info = new CLS_RegistroComprobantesDescargados();
                CLS_MAESTRA dbMaestra_DAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                string tableName = dbMaestra_DAL.GetHeaderTableName(CLS_RegistroComprobantesDescargados_DAL.BookName);

                if (!string.IsNullOrEmpty(tableName))
                {
                    string sql = string.Format("select * from {0} where (num_doc >0) and (num_doc ={1})", tableName, id);
                    DataTable datTemporal = SqlHelper.ExecuteDatatable(sql, this.ConnectionString);

                    if (datTemporal != null && datTemporal.Rows.Count > 0)
                    {
                        return GetEntityObject(datTemporal.Rows[0]);
                    }
                    else
                        return null;
                }
                else return null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns every live record for one month of one year, or null rather than an empty list
        /// when there are none. The numbers are embedded in quotes, so mes 3 and año 2021 become
        /// ANIO = '2021' and MES = '3', which SQL Server converts for the comparison.
        /// </summary>
        public List<CLS_RegistroComprobantesDescargados> GetEntityObjectsByMesAño(int mes, int año)
        {
            try
            {
                CLS_MAESTRA dbMaestra_DAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                string tableName = dbMaestra_DAL.GetHeaderTableName(CLS_RegistroComprobantesDescargados_DAL.BookName);

                string sql = string.Format("select * from {0} where ({1} > 0) and ({2} = '{3}') and ({4} = '{5}')",
                    tableName,
                    "NUM_DOC",
                    "ANIO",
                    año,
                    "MES",
                    mes);
                DataTable datTemporal = SqlHelper.ExecuteDatatable(sql, this.ConnectionString);

                if (datTemporal != null && datTemporal.Rows.Count > 0)
                {
                    List<CLS_RegistroComprobantesDescargados> Result = new List<CLS_RegistroComprobantesDescargados>();

                    foreach (DataRow drResults in datTemporal.Rows)
                    {
                        Result.Add(GetEntityObject(drResults));
                    }
                    return Result;
                }
                else return null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns live records whose rebuilt date lies in the range and whose TipoComprobante
        /// equals either emitidos or recibidos, or null when none match. Null type arguments become
        /// empty strings, and single quotes are doubled before the values are embedded. Rows are
        /// sorted by TipoComprobante descending, then by year, month and day ascending.
        /// </summary>
        public List<CLS_RegistroComprobantesDescargados> GetEntityObjectsByFechaInicioYFin(DateTime fhaInicio, DateTime fhaFin,string emitidos, string recibidos)
        {
            try
            {
                CLS_MAESTRA dbMaestra_DAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                string tableName = dbMaestra_DAL.GetHeaderTableName(CLS_RegistroComprobantesDescargados_DAL.BookName);

                // dateadd rebuilds a date from the three integer columns: the integer dia - 1 is
                // read as days after 1900-01-01, and then (anio - 1900) * 12 + mes - 1 months are
                // added. For anio 1901, mes 2, dia 10 this adds 13 months to day offset 9 and
                // gives year 1901, month 2, day 10. BETWEEN includes both ends, and the rebuilt
                // value has no time part, so the fhaFin day is included.
                string sql = string.Format("select * from {0} where ({1} > 0) and dateadd(mm, (anio - 1900) * 12 + mes - 1 , dia - 1) between '{2}' and '{3}' and (TipoComprobante = '{4}' or TipoComprobante='{5}') order by TipoComprobante desc, anio asc, mes asc, dia asc",
                    tableName,
                    "NUM_DOC",
                    fhaInicio.ToString("yyyy-MM-dd"),
                    fhaFin.ToString("yyyy-MM-dd"),
                    (emitidos ?? string.Empty).Replace("'", "''"),
                    (recibidos ?? string.Empty).Replace("'", "''"));
                DataTable datTemporal = SqlHelper.ExecuteDatatable(sql, this.ConnectionString);

                if (datTemporal != null && datTemporal.Rows.Count > 0)
                {
                    List<CLS_RegistroComprobantesDescargados> Result = new List<CLS_RegistroComprobantesDescargados>();

                    foreach (DataRow drResults in datTemporal.Rows)
                    {
                        Result.Add(GetEntityObject(drResults));
                    }
                    return Result;
                }
                else return null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns the first row for that day and comprobante type, or null. tipoComprobante is
        /// trimmed and its quotes doubled; a null value throws inside the try and reaches the
        /// caller as a plain Exception.
        /// </summary>
        public CLS_RegistroComprobantesDescargados GetEntityObjectByFecha(int dia, int mes, int año, string tipoComprobante)
        {
            try
            {
                CLS_MAESTRA dbMaestra_DAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                string tableName = dbMaestra_DAL.GetHeaderTableName(CLS_RegistroComprobantesDescargados_DAL.BookName);

                string sql = string.Format("select * from {0} where ({1} > 0) and ({2} = {3}) and ({4} = {5}) and ({6} = {7})and ({8} = '{9}')",
                    tableName,
                    "NUM_DOC",
                    "ANIO",
                    año,
                    "MES",
                    mes,
                    "DIA",
                    dia, 
                    "TipoComprobante", 
                    tipoComprobante.Trim().Replace("'", "''"));
                DataTable datTemporal = SqlHelper.ExecuteDatatable(sql, this.ConnectionString);

                if (datTemporal != null && datTemporal.Rows.Count > 0)
                {
                    return GetEntityObject(datTemporal.Rows[0]);
                }
                else 
                    return null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// True only when the lookup finds a row with a positive Id; exceptions from the lookup
        /// propagate.
        /// </summary>
        public bool FechaExists(int dia, int mes, int año, string tipoComprobante)
        {
            CLS_RegistroComprobantesDescargados info = GetEntityObjectByFecha(dia, mes, año, tipoComprobante);

            return (info != null && info.Id > 0);
        }

        #endregion

        #region Persistence methods

        /// <summary>
        /// Builds a column/value list from the entity and passes it with the book name to
        /// Functions.InsertinBook, returning that call's result. Returns int.MinValue when info is
        /// null or the book has no table name.
        /// </summary>
        public int Insert(CLS_RegistroComprobantesDescargados info)
        {
            try
            {
                if (info != null)
                {
                    List<CLS_FieldValues> Result = new List<CLS_FieldValues>();
                    Result.Add(new CLS_FieldValues("ANIO", info.Año.ToString(), ModEnums.FieldType.Numeric));
                    Result.Add(new CLS_FieldValues("DOWNLOADED", (info.Descargado? 1 : 0).ToString(), ModEnums.FieldType.Numeric));
                    Result.Add(new CLS_FieldValues("DIA", info.Dia.ToString(), ModEnums.FieldType.Numeric));
                    // MinValue is written as an empty string, which GetEntityObject reads back as
                    // MinValue; any other date goes through DateTime.ToString(), so its text
                    // follows the current culture.
                    Result.Add(new CLS_FieldValues("LASTDATE", info.FechaUltimoComprobante > DateTime.MinValue ? info.FechaUltimoComprobante.ToString() : "", ModEnums.FieldType.Date));
                    Result.Add(new CLS_FieldValues("MES", info.Mes.ToString(), ModEnums.FieldType.Numeric));
                    Result.Add(new CLS_FieldValues("SERIEFOLIO", info.SerieFolio, ModEnums.FieldType.Text));
                    Result.Add(new CLS_FieldValues("TOTAL", info.TotalComprobantes.ToString(), ModEnums.FieldType.Numeric));
                    Result.Add(new CLS_FieldValues("TipoComprobante", info.TipoComprobante, ModEnums.FieldType.Text));

                    CLS_MAESTRA dbMaestra_DAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                    string tablename = dbMaestra_DAL.GetHeaderTableName(CLS_RegistroComprobantesDescargados_DAL.BookName);
                    if (!string.IsNullOrEmpty(tablename))
                    {
                        return Functions.InsertinBook(CLS_RegistroComprobantesDescargados_DAL.BookName, Result, null, this.ConnectionString);
                    }
                }
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Sends the same field list as Insert to Functions.UpdateinBook, with info.Id selecting
        /// the row; returns int.MinValue when info is null or the book has no table name.
        /// </summary>
        public int Update(CLS_RegistroComprobantesDescargados info)
        {
            try
            {
                if (info != null)
                {
                    List<CLS_FieldValues> Result = new List<CLS_FieldValues>();
                    Result.Add(new CLS_FieldValues("ANIO", info.Año.ToString(), ModEnums.FieldType.Numeric));
                    Result.Add(new CLS_FieldValues("DOWNLOADED", (info.Descargado ? 1 : 0).ToString(), ModEnums.FieldType.Numeric));
                    Result.Add(new CLS_FieldValues("DIA", info.Dia.ToString(), ModEnums.FieldType.Numeric));
                    Result.Add(new CLS_FieldValues("LASTDATE", info.FechaUltimoComprobante > DateTime.MinValue ? info.FechaUltimoComprobante.ToString() : "", ModEnums.FieldType.Date));
                    Result.Add(new CLS_FieldValues("MES", info.Mes.ToString(), ModEnums.FieldType.Numeric));
                    Result.Add(new CLS_FieldValues("SERIEFOLIO", info.SerieFolio, ModEnums.FieldType.Text));
                    Result.Add(new CLS_FieldValues("TOTAL", info.TotalComprobantes.ToString(), ModEnums.FieldType.Numeric));
                    Result.Add(new CLS_FieldValues("TipoComprobante", info.TipoComprobante, ModEnums.FieldType.Text));

                    CLS_MAESTRA dbMaestra_DAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                    string tablename = dbMaestra_DAL.GetHeaderTableName(CLS_RegistroComprobantesDescargados_DAL.BookName);
                    if (!string.IsNullOrEmpty(tablename))
                    {
                        return Functions.UpdateinBook(CLS_RegistroComprobantesDescargados_DAL.BookName, Result, null, info.Id, this.ConnectionString);
                    }
                }
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        public int Delete(int id)
        {
            try
            {
                CLS_MAESTRA dbMaestra_DAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                string tableName = dbMaestra_DAL.GetHeaderTableName(CLS_RegistroComprobantesDescargados_DAL.BookName);

                if (!string.IsNullOrEmpty(tableName))
                {
                    string strSQL = string.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}; SELECT @@RowCount", tableName, id);
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(strSQL, this.ConnectionString));
                }
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        #endregion

        #region
        /// <summary>
        /// Lists the CFDI rows of one SAT process, joined by UUID to their gMaestraSAT details.
        /// With both joins left outer, a process with no CFDI rows still gives one row of nulls,
        /// and a CFDI row with no gMaestraSAT match keeps null detail columns.
        /// </summary>
        public DataTable GetImportedResults(int SessionId)
        {
            string strSQL = string.Empty;
            // This is a fixed non-empty literal, so the check below always passes and the method
            // never returns null.
            string tblSAT = "gMaestra";
            DataTable datImportedResults = new DataTable();

            try
            {
                if (!string.IsNullOrEmpty(tblSAT))
                {
                    // Estado is 'Vigente' only when Cancelled is 0; a NULL Cancelled falls to ELSE
                    // and shows 'Cancelado'. The text after -- is a T-SQL line comment that the \n
                    // ends, so the ORDER BY line is still part of the query.
                    strSQL = string.Format("Select SATpcfdi.UUID As [UUID]," +
                                                                  "gmS.RFCEmisorSAT As [RFC Emisor], gmS.RazonSocialEmisorSAT As [Razón Social Emisor], gmS.RFCReceptorSAT As [RFC Receptor], gmS.RazonSocialReceptorSAT As [Razón Social Receptor], " +
                                                                  "gmS.FechaFacturacionSAT As [Fecha de Emisión],gmS.FechaTimbradoSAT As [Fecha de Timbrado], gmS.TotalSAT As [Total], gmS.OrigenSAT As [Origen]," +
                                                                  "gmS.TipoComprobanteSAT As [Tipo Comprobante], " +
                                                                  "Case When (SATpcfdi.Cancelled = 0) Then 'Vigente' else 'Cancelado' End As [Estado],SATpcfdi.Downloaded As [Descargado], " +
                                                                  "SATpcfdi.Imported As [Importado], SATpcfdi.URL As [Resultado] " +
                                                                  "from SATProcess SATp left outer join SATProcessCFDI SATpcfdi on SATp.ProcessId = SATpcfdi.SessionId " +
                                                                  "left outer join gMaestraSAT gmS on SATpcfdi.UUID = gmS.UUIDSAT " +
                                                                  "Where SATp.ProcessId = {0}" +
                                                                  "-- And (Format(gmS.FechaTimbradoSAT,'yyyy-MM-dd') Between Format(SATp.InitialDate,'yyyy-MM-dd') And Format(SATp.FinalDate,'yyyy-MM-dd') Or gmS.FechaTimbradoSAT is Null) \n" +
                                                                  "Order by FinalDate;",
                                    SessionId);
                    datImportedResults = SqlHelper.ExecuteDatatable(strSQL, ConnectionString, 900);

                    return datImportedResults;
                }
                else return null;

            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

       
        /// <summary>
        /// Lists cancelled live gMaestraSAT records billed within the range, optionally limited to
        /// given UUIDs; errors are rethrown with the method name prefixed to the message.
        /// </summary>
        public DataTable GetCancelledResults(DateTime StartDate, DateTime EndDate, string UUIDs)
        {
            try
            {
                string tblSAT = m_dbMaestra_DAL.GetHeaderTableName(this.m_gMaestraSAT_DAL.BookName);
                // UUIDs is expected as a SQL list such as 'a1-b2','c3-d4'. Every character other
                // than hex digits, hyphens, apostrophes, commas and whitespace is removed before
                // the text goes inside IN (...). A null or empty value adds no filter.
                string whereUUIDS = string.IsNullOrEmpty(UUIDs) ? string.Empty : string.Format("and UUIDSAT in ({0})", Regex.Replace(UUIDs, @"[^0-9A-Fa-f\-',\s]", string.Empty));
                // The parts are not zero-padded, so month 3 and day 5 are written as 3 and 5, not
                // 03 and 05.
                string strInitialDate = string.Format("{0}-{1}-{2}", StartDate.Year, StartDate.Month, StartDate.Day);
                string strFinalDate = string.Format("{0}-{1}-{2}", EndDate.Year, EndDate.Month, EndDate.Day);
                // dateadd(DD, DATEDIFF(DD,0,x),0) removes the time from FechaFacturacionSAT, so
                // rows billed at any hour of the end day are included.
                string strSQL = string.Format("Select UUIDSAT As [UUID], RFCEmisorSAT As [RFC Emisor], RazonSocialEmisorSAT As [Razón Social Emisor], RFCReceptorSAT As [RFC Receptor], " +
                                                              "RazonSocialReceptorSAT As [Razón Social Receptor], FechaFacturacionSAT As [Fecha de Emisión], FechaTimbradoSAT As [Fecha de Timbrado], " +
                                                              "TotalSAT As [Total], TipoComprobanteSAT As [Tipo Comprobante], 'Cancelado' As [Estado] from {0} Where NUM_DOC>0 and CanceladoSAT = 1 and (dateadd(DD,DATEDIFF(DD,0,FechaFacturacionSAT),0) between '{1}' and '{2}') {3}", tblSAT, strInitialDate, strFinalDate, whereUUIDS);
                return SqlHelper.ExecuteDatatable(strSQL, ConnectionString, 900);

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetCancelledResults: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Deletes the SATProcess row for this session; the statement itself touches no other
        /// table.
        /// </summary>
        public void DisposeTables(int SessionId)
        {
            string strSQL = string.Empty;

            try
            {
                strSQL = string.Format("Delete from SATProcess Where ProcessId = {0};", SessionId);
                SqlHelper.ExecuteNonQuery(strSQL, ConnectionString, 900);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        
        /// <summary>
        /// Returns one summary row per process, grouping on every listed SATProcess column and
        /// counting CFDI rows through the left join. CASE without ELSE gives NULL for rows that
        /// don't match, SUM skips those, and IsNull turns an all-null sum into 0, so a process with
        /// no CFDI rows shows zero counts. An unknown SessionId gives an empty table.
        /// </summary>
        public DataTable GetReportResults(int SessionId)
        {
            string strSQL = string.Empty;
            DataTable datImportedResults = new DataTable();
            try
            {
                strSQL = string.Format("Select ProcessUser,Comments, InitialDate As FhaIni, FinalDate As FhaFin, StartOn As FhaIniP, EndOn As FhaFinP, AmountFind, AmountDownload, AmountImport, SaveInvoice, SaveReceived, Complement, SearchFinished, DownloadFinished, ImportFinished, Overwrite, ImportClients, ImportSuppliers, ImportProducts, ImportEmployes, ImportSuplierProduct, ImportEmployesProduct, ImportFinished2, IsNull(Sum(CASE WHEN (spc.Downloaded = 1)  THEN 1 ELSE 0 END),0) As RealDownloads, IsNull(Sum(Case When (Cancelled = 1 and CFDIType = 0) Then 1 End),0) As CanceledIssued, IsNull(Sum(Case When (Cancelled = 1 and CFDIType = 1) Then 1 End),0) As CanceledReceived, KeepFiles, RetryImport, RetryImportReceived From SATProcess sp left outer join SATProcessCFDI spc On sp.ProcessId = spc.SessionId Where sp.ProcessId = {0} group by ProcessUser, Comments, InitialDate, FinalDate, StartOn, EndOn ,AmountFind, AmountDownload, AmountImport, SaveInvoice, SaveReceived, Complement, SearchFinished, DownloadFinished, ImportFinished, Overwrite, ImportClients, ImportSuppliers, ImportProducts, ImportEmployes, ImportSuplierProduct, ImportEmployesProduct, ImportFinished2, KeepFiles, RetryImport, RetryImportReceived ", SessionId);
                datImportedResults = SqlHelper.ExecuteDatatable(strSQL, ConnectionString, 900);
                return datImportedResults;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        #endregion
    }
    #endregion
}
