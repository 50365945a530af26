/*
 * Reads and writes a register of SAT download runs kept in a book table, where each row holds a
 * year, month, day, TipoComprobante, totals and a downloaded flag, and also runs report queries
 * over the SATProcess, SATProcessCFDI and gMaestraSAT tables. Each book method first resolves the
 * physical table for BookName through CLS_MAESTRA.GetHeaderTableName. It then either queries that
 * table with SqlHelper and maps each row through GetEntityObject(DataRow), or hands a field list
 * to Functions.InsertinBook or UpdateinBook. Delete negates NUM_DOC, and every read of the book
 * filters on NUM_DOC > 0, so deleted rows drop out of all lookups. ConnectionString must be set,
 * from CONFIG or by the caller, before any call.
 */
using MinetraCore.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public class CLS_RegistroComprobantesDescargados_DAL
    {
        /// <summary>
        /// Name of the book whose header table stores the register; each book method resolves it to
        /// a table name before building SQL.
        /// </summary>
        public const string BookName = "RegistroDescargadosSAT";
        /// <summary>
        /// Used only by GetCancelledResults, which takes the gMaestraSAT book name from it.
        /// </summary>
        private CLS_gMaestraSAT_DAL m_gMaestraSAT_DAL;
        /// <summary>
        /// Used only by GetCancelledResults to resolve that book name to a table name.
        /// </summary>
        private CLS_MAESTRA m_dbMaestra_DAL;

        public CLS_RegistroComprobantesDescargados_DAL()
        {
            // ConnectionString stays null when the configured string is empty, so the caller must
            // assign it before querying.
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
                this.ConnectionString = CONFIG.SystemConnectionString;
            if (m_gMaestraSAT_DAL == null)
                m_gMaestraSAT_DAL = new CLS_gMaestraSAT_DAL();
            if (m_dbMaestra_DAL == null)
                m_dbMaestra_DAL = new CLS_MAESTRA();
        }

        public string ConnectionString { get; set; }

        /// <summary>
        /// Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. d'x
        /// becomes d''x; null is returned as null, and string.Format then renders it as an empty
        /// literal.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }
        
        /// <summary>
        /// Maps one row of the book table to an entity. A column holding DBNull leaves that
        /// property at the entity's default. Every named column must exist in the row, otherwise
        /// the indexer throws and the error is rethrown with only its message.
        /// </summary>
        public CLS_RegistroComprobantesDescargados GetEntityObject(DataRow row)
        {
            CLS_RegistroComprobantesDescargados info = new CLS_RegistroComprobantesDescargados();

            try
            {
                if (row["NUM_DOC"] != DBNull.Value)
                    info.Id = Convert.ToInt32(row["NUM_DOC"]);
                if (row["ANIO"] != DBNull.Value)
                    info.Año = Convert.ToInt32(row["ANIO"]);
                if (row["MES"] != DBNull.Value)
                    info.Mes = Convert.ToInt32(row["MES"]);
                if (row["DIA"] != DBNull.Value)
                    info.Dia = Convert.ToInt32(row["DIA"]);
                if (row["TOTAL"] != DBNull.Value)
                    info.TotalComprobantes = Convert.ToInt32(row["TOTAL"]);
                // Only the value 1 counts as downloaded; 0, 2 or any other number gives false.
                if (row["DOWNLOADED"] != DBNull.Value)
                    info.Descargado = Convert.ToInt32(row["DOWNLOADED"]) == 1;
                // A LASTDATE that renders as empty text maps to DateTime.MinValue, the same value
                // Insert and Update turn back into an empty string.
                if (row["LASTDATE"] != DBNull.Value)
                    if (!string.IsNullOrEmpty(row["LASTDATE"].ToString()))
                        info.FechaUltimoComprobante = Convert.ToDateTime(row["LASTDATE"]);
                    else
                        info.FechaUltimoComprobante = DateTime.MinValue;
                if (row["SERIEFOLIO"] != DBNull.Value)
                    info.SerieFolio = row["SERIEFOLIO"].ToString();
                if (row["TipoComprobante"] != DBNull.Value)
                    info.TipoComprobante = row["TipoComprobante"].ToString();
                return info;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }
        
        /// <summary>
        /// Returns null both when the table name cannot be resolved and when no live row matches.
        /// Because of the num_doc &gt; 0 filter, an id of zero or below never matches, so rows
        /// negated by Delete are not found.
        /// </summary>
        public CLS_RegistroComprobantesDescargados GetEntityObject(int id)
        {
            try
            {
                CLS_RegistroComprobantesDescargados info = new CLS_RegistroComprobantesDescargados();
                CLS_MAESTRA BooksDAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                string formName = BooksDAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(formName))
                {
                    DataTable dt = SqlHelper.ExecuteDatatable(string.Format("select * from {0} where (num_doc >0) and (num_doc ={1})", formName, id), this.ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        // If several rows share the number, only the first one returned is mapped.
                        return GetEntityObject(dt.Rows[0]);
                    }
                    return null;
                }
                return null;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Returns the live rows for one month of one year, or null rather than an empty list when
        /// none match.
        /// </summary>
        public List<CLS_RegistroComprobantesDescargados> GetEntityObjectsByMesAño(int mes, int año)
        {
            try
            {
                CLS_MAESTRA BooksDAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                string formName = BooksDAL.GetHeaderTableName(BookName);
                // ANIO and MES are compared with quoted literals; e.g. año 2024 and mes 3 produce
                // ANIO = '2024' and MES = '3'.
                DataTable dt = SqlHelper.ExecuteDatatable(string.Format("select * from {0} where ({1} > 0) and ({2} = '{3}') and ({4} = '{5}')", 
                    formName, "NUM_DOC", 
                    "ANIO", año, 
                    "MES", mes), ConnectionString);
                if (dt != null && dt.Rows.Count > 0)
                {
                    List<CLS_RegistroComprobantesDescargados> list = new List<CLS_RegistroComprobantesDescargados>();
                    foreach (DataRow row in dt.Rows)
                    {
                        list.Add(GetEntityObject(row));
                    }
                    return list;
                }
                return null;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Returns live rows whose rebuilt date lies in the inclusive range fhaInicio to fhaFin and
        /// whose TipoComprobante equals either emitidos or recibidos. Rows are ordered by
        /// TipoComprobante descending, then by date; null is returned when none match.
        /// </summary>
        public List<CLS_RegistroComprobantesDescargados> GetEntityObjectsByFechaInicioYFin(DateTime fhaInicio, DateTime fhaFin, string emitidos, string recibidos)
        {
            try
            {
                CLS_MAESTRA BooksDAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                string formName = BooksDAL.GetHeaderTableName(BookName);
                // The date is rebuilt from three columns: the integer dia - 1 converts to a
                // datetime that many days after 1900-01-01, and (anio - 1900) * 12 + mes - 1
                // months are added. For anio 2023, mes 3, dia 5 this is 1900-01-05 plus 1478
                // months, giving 2023-03-05. Only the date part of fhaInicio and fhaFin is sent.
                DataTable dt = SqlHelper.ExecuteDatatable(string.Format("select * from {0} where ({1} > 0) and dateadd(mm, (anio - 1900) * 12 + mes - 1 , dia - 1) between '{2}' and '{3}' and (TipoComprobante = '{4}' or TipoComprobante='{5}') order by TipoComprobante desc, anio asc, mes asc, dia asc",
                    formName, "NUM_DOC", 
                    fhaInicio.ToString("yyyy-MM-dd"), fhaFin.ToString("yyyy-MM-dd"), EscapeSql(emitidos), EscapeSql(recibidos)), ConnectionString);
                if (dt != null && dt.Rows.Count > 0)
                {
                    List<CLS_RegistroComprobantesDescargados> list = new List<CLS_RegistroComprobantesDescargados>();
                    foreach (DataRow row in dt.Rows)
                    {
                        list.Add(GetEntityObject(row));
                    }
                    return list;
                }
                return null;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Looks up the live row for one day and one TipoComprobante. tipoComprobante is trimmed
        /// before comparison, so a null argument raises an exception, which is rewrapped. Only the
        /// first match is returned, and null when there is none.
        /// </summary>
        public CLS_RegistroComprobantesDescargados GetEntityObjectByFecha(int dia, int mes, int año, string tipoComprobante)
        {
            try
            {
                CLS_MAESTRA BooksDAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                string formName = BooksDAL.GetHeaderTableName(BookName);
                DataTable dt = SqlHelper.ExecuteDatatable(string.Format("select * from {0} where ({1} > 0) and ({2} = {3}) and ({4} = {5}) and ({6} = {7})and ({8} = '{9}')",
                    formName, "NUM_DOC",
                    "ANIO", año,
                    "MES", mes, "DIA", dia,
                    "TipoComprobante", EscapeSql(tipoComprobante.Trim())), ConnectionString);
                if (dt != null && dt.Rows.Count > 0)
                {
                    return GetEntityObject(dt.Rows[0]);
                }
                return null;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Any exception from the lookup, including one caused by a null tipoComprobante,
        /// propagates instead of producing false.
        /// </summary>
        public bool FechaExists(int dia, int mes, int año, string tipoComprobante)
        {
            CLS_RegistroComprobantesDescargados info = GetEntityObjectByFecha(dia, mes, año, tipoComprobante);
            return (info != null && info.Id > 0);
        }

        /// <summary>
        /// Writes a new register row through Functions.InsertinBook and returns its result;
        /// int.MinValue means info was null or the book's table name could not be resolved.
        /// </summary>
        public int Insert(CLS_RegistroComprobantesDescargados info)
        {
            try
            {
                if (info != null)
                {
                    // Values travel as text tagged with a field type; Descargado becomes 1 or 0,
                    // matching how GetEntityObject reads DOWNLOADED back.
                    List<CLS_FieldValues> flds = new List<CLS_FieldValues>();
                    flds.Add(new CLS_FieldValues("ANIO", info.Año.ToString(), ModEnums.FieldType.Number));
                    flds.Add(new CLS_FieldValues("DOWNLOADED", info.Descargado ? "1" : "0", ModEnums.FieldType.Number));
                    flds.Add(new CLS_FieldValues("DIA", info.Dia.ToString(), ModEnums.FieldType.Number));
                    // DateTime.MinValue, the unset value, is written as an empty string; any other
                    // date uses the current culture's default ToString format.
                    flds.Add(new CLS_FieldValues("LASTDATE", 
                        (info.FechaUltimoComprobante > DateTime.MinValue) ? info.FechaUltimoComprobante.ToString() : "", ModEnums.FieldType.Date));
                    flds.Add(new CLS_FieldValues("MES", info.Mes.ToString(), ModEnums.FieldType.Number));
                    flds.Add(new CLS_FieldValues("SERIEFOLIO", info.SerieFolio, ModEnums.FieldType.Text));
                    flds.Add(new CLS_FieldValues("TOTAL", info.TotalComprobantes.ToString(), ModEnums.FieldType.Number));
                    flds.Add(new CLS_FieldValues("TipoComprobante", info.TipoComprobante, ModEnums.FieldType.Text));

                    CLS_MAESTRA dbMaestra = new CLS_MAESTRA{ ConnectionString = this.ConnectionString };
                    string formName = dbMaestra.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(formName))
                        return Functions.InsertinBook(BookName, flds, null, this.ConnectionString);
                }
                return int.MinValue;
            }
            catch(Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Sends the same field list as Insert to Functions.UpdateinBook for the row whose number
        /// is info.Id; int.MinValue again signals null info or an unresolved table.
        /// </summary>
        public int Update(CLS_RegistroComprobantesDescargados info)
        {
            try
            {
                if (info != null)
                {
                    List<CLS_FieldValues> flds = new List<CLS_FieldValues>();
                    flds.Add(new CLS_FieldValues("ANIO", info.Año.ToString(), ModEnums.FieldType.Number));
                    flds.Add(new CLS_FieldValues("DOWNLOADED", info.Descargado ? "1" : "0", ModEnums.FieldType.Number));
                    flds.Add(new CLS_FieldValues("DIA", info.Dia.ToString(), ModEnums.FieldType.Number));
                    flds.Add(new CLS_FieldValues("LASTDATE", 
                        (info.FechaUltimoComprobante > DateTime.MinValue) ? info.FechaUltimoComprobante.ToString() : "", ModEnums.FieldType.Date));
                    flds.Add(new CLS_FieldValues("MES", info.Mes.ToString(), ModEnums.FieldType.Number));
                    flds.Add(new CLS_FieldValues("SERIEFOLIO", info.SerieFolio, ModEnums.FieldType.Text));
                    flds.Add(new CLS_FieldValues("TOTAL", info.TotalComprobantes.ToString(), ModEnums.FieldType.Number));
                    flds.Add(new CLS_FieldValues("TipoComprobante", info.TipoComprobante, ModEnums.FieldType.Text));

                    CLS_MAESTRA dbMaestra = new CLS_MAESTRA { ConnectionString = this.ConnectionString };
                    string formName = dbMaestra.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(formName))
                        return Functions.UpdateinBook(BookName, flds, null, info.Id, this.ConnectionString);
                }
                return int.MinValue;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        public int Delete(int id)
        {
            try
            {
                CLS_MAESTRA BooksDAL = new CLS_MAESTRA { ConnectionString = this.ConnectionString };
                string formName = BooksDAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(formName))
                {
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format(
                        "UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}; SELECT @@RowCount",
                    formName, id), this.ConnectionString));
                }
                return int.MinValue;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Returns one row per CFDI recorded for the session, joined to gMaestraSAT by UUID to add
        /// issuer, receiver, dates, total and origin.
        /// </summary>
        public DataTable GetImportedResults(int SessionId)
        {
            string dbName = string.Empty;
            string MaestraTName = "gMaestra";
            DataTable x_table = new DataTable();
            try
            {
                if (!string.IsNullOrEmpty(MaestraTName))
                {
                    // Both joins are left outer, so a process with no CFDI rows still yields one
                    // row of nulls, and a CFDI with no gMaestraSAT match keeps its own columns
                    // with the rest null. Estado is Vigente only when Cancelled is 0, so a null
                    // Cancelled also shows as Cancelado. On the Where line everything after -- is
                    // a SQL comment, so only ProcessId filters, while the Order by on the next
                    // line still applies.
                    x_table = SqlHelper.ExecuteDatatable(string.Format(
@"Select SATpcfdi.UUID As [UUID],
gmS.RFCEmisorSAT As [RFC Emisor], 
gmS.RazonSocialEmisorSAT As [Razón Social Emisor],  
gmS.RFCReceptorSAT As [RFC Receptor], 
gmS.RazonSocialReceptorSAT As [Razón Social Receptor],  
gmS.FechaFacturacionSAT As [Fecha de Emisión],
gmS.FechaTimbradoSAT As [Fecha de Timbrado], 
gmS.TotalSAT As [Total],  
gmS.OrigenSAT As [Origen], 
gmS.TipoComprobanteSAT As [Tipo Comprobante],  
Case When (SATpcfdi.Cancelled = 0) Then 'Vigente'
else 'Cancelado' End As [Estado],SATpcfdi.Downloaded As [Descargado],
SATpcfdi.Imported As [Importado],
SATpcfdi.URL As [Resultado] 
from SATProcess SATp 
left outer join SATProcessCFDI SATpcfdi on SATp.ProcessId = SATpcfdi.SessionId 
left outer join gMaestraSAT gmS on SATpcfdi.UUID = gmS.UUIDSAT 
Where SATp.ProcessId = {0}-- And (Format(gmS.FechaTimbradoSAT,'yyyy-MM-dd') Between Format(SATp.InitialDate,'yyyy-MM-dd') And Format(SATp.FinalDate,'yyyy-MM-dd') Or gmS.FechaTimbradoSAT is Null)
Order by FinalDate;",
                    SessionId), this.ConnectionString, 900);
                    return x_table;
                }
                return null;
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        /// <summary>
        /// Lists cancelled rows of the gMaestraSAT book whose issue date falls between StartDate
        /// and EndDate, both inclusive by day.
        /// </summary>
        public DataTable GetCancelledResults(DateTime StartDate, DateTime EndDate, string UUIDs)
        {
            try
            {
                string cancelados = m_dbMaestra_DAL.GetHeaderTableName(m_gMaestraSAT_DAL.BookName);
                // UUIDs is placed verbatim inside IN (...), so it must already be a
                // comma-separated list of quoted values such as 'a','b'; null or empty drops the
                // filter.
                string filtro_uuid = string.IsNullOrEmpty(UUIDs) ? string.Empty : string.Format("and UUIDSAT in ({0})", UUIDs);
                // Parts are not zero-padded, e.g. year 2024, month 3, day 5 gives 2024-3-5.
                string fhaIni = string.Format("{0}-{1}-{2}", StartDate.Year, StartDate.Month, StartDate.Day);
                string fhaFn = string.Format("{0}-{1}-{2}", EndDate.Year, EndDate.Month, EndDate.Day);
                // DATEADD over DATEDIFF from day 0 truncates FechaFacturacionSAT to midnight, so
                // documents from any time on the end day are included; LEN(UUIDSAT)=36 keeps only
                // values of the 36-character UUID length.
                return SqlHelper.ExecuteDatatable(string.Format(
                    @"Select UUIDSAT As [UUID],RFCEmisorSAT As [RFC Emisor], 
                    RazonSocialEmisorSAT As [Razón Social Emisor],  
                    RFCReceptorSAT As [RFC Receptor],  
                    RazonSocialReceptorSAT As [Razón Social Receptor],  
                    FechaFacturacionSAT As [Fecha de Emisión],
                    FechaTimbradoSAT As [Fecha de Timbrado], 
                    TotalSAT As [Total],  
                    TipoComprobanteSAT As [Tipo Comprobante],  
                    'Cancelado' As [Estado],
                    OrigenSAT as [Origen] from {0} 
                    Where NUM_DOC>0 and CanceladoSAT = 1 and (dateadd(DD,DATEDIFF(DD,0,FechaFacturacionSAT),0) 
                    between '{1}' and '{2}') {3}
                    and LEN(UUIDSAT)=36", cancelados, fhaIni, fhaFn, filtro_uuid), this.ConnectionString, 900);
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("GetCancelledResults: {0}", e.Message));
            }
        }
        
        /// <summary>
        /// Deletes only the SATProcess row for the session; this statement leaves SATProcessCFDI
        /// rows in place.
        /// </summary>
        public void DisposeTables(int SessionId)
        {
            try
            {
                string dbName = string.Empty;
                SqlHelper.ExecuteNonQuery(string.Format(@"Delete from SATProcess Where ProcessId = {0};", SessionId), this.ConnectionString, 900);
            }
            catch(Exception e)
            {
                throw e;
            }
        }

        /// <summary>
        /// Returns one summary row for the session: grouping by every selected SATProcess column
        /// collapses the left-joined CFDI rows, and the sums count them. A CASE without ELSE yields
        /// NULL, which Sum skips, and IsNull turns an all-null sum into 0, so a session with no
        /// CFDI rows gets 0 for all three counts. CFDIType 0 is counted as issued and 1 as
        /// received. An unknown session id gives an empty table.
        /// </summary>
        public DataTable GetReportResults(int SessionId)
        {
            string dbName = string.Empty;
            DataTable x_table = new DataTable();
            try
            {
                x_table = SqlHelper.ExecuteDatatable(string.Format(
                    @"Select ProcessUser,Comments, InitialDate As FhaIni, 
                    FinalDate As FhaFin, StartOn As FhaIniP, EndOn As FhaFinP, 
                    AmountFind, AmountDownload, AmountImport, SaveInvoice, SaveReceived,
                    Complement, SearchFinished, DownloadFinished, ImportFinished,
                    Overwrite,ImportClients,ImportSuppliers,ImportProducts,ImportEmployes,
                    ImportSuplierProduct,ImportEmployesProduct,ImportFinished2, 
                    IsNull(Sum(CASE WHEN (spc.Downloaded = 1) 
                    THEN 1 
                    ELSE 0 
                    END),0) As RealDownloads,
                    IsNull(Sum(Case When (Cancelled = 1 and CFDIType = 0) Then 1 End),0) As CanceledIssued,
                    IsNull(Sum(Case When (Cancelled = 1 and CFDIType = 1) Then 1 End),0) As CanceledReceived,KeepFiles,
                    RetryImport,RetryImportReceived
                    From 
                    SATProcess sp 
                    left outer join SATProcessCFDI spc On sp.ProcessId = spc.SessionId 
                    Where sp.ProcessId = {0}
                    group by ProcessUser, Comments, InitialDate, FinalDate, StartOn, 
                    EndOn ,AmountFind, AmountDownload, AmountImport, SaveInvoice, SaveReceived,
                    Complement, SearchFinished, DownloadFinished, ImportFinished,
                    Overwrite,ImportClients,ImportSuppliers,ImportProducts,
                    ImportEmployes,ImportSuplierProduct,
                    ImportEmployesProduct,ImportFinished2,KeepFiles,RetryImport,RetryImportReceived ", SessionId), this.ConnectionString, 900);
                return x_table;
            }
            catch(Exception e)
            {
                throw e;
            }
        }

    }
}
