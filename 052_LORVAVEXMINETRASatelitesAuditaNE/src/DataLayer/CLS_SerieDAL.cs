/*
 * Loads the active series records of the Aud_Series book as CLS_SerieInfo objects. GetSeriesTable
 * resolves the book's table through CLS_MAESTRA and selects rows that are live (num_doc > 0) and
 * have Active = 1. GetSeries maps each of those rows to an entity and fills defaults for empty
 * columns.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    class CLS_SerieDAL
    {
        public const string m_BookNamePrefix = "Aud_Series";
        public string ConnectionString { get; set; }
        string TableName = string.Empty;

        public CLS_SerieDAL()
        {
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
                this.ConnectionString = CONFIG.SystemConnectionString;
        }

        /// <summary>
        /// Returns an empty list, never null, when no rows come back; exceptions are rethrown as
        /// caught.
        /// </summary>
        public List<CLS_SerieInfo> GetSeries()
        {
            try
            {
                DataTable dt = GetSeriesTable();
                List<CLS_SerieInfo> list = new List<CLS_SerieInfo>();
                if (dt != null && dt.Rows.Count > 0)
                {
                    foreach (DataRow row in dt.Rows)
                    {
                        CLS_SerieInfo info = new CLS_SerieInfo();
                        // A DataRow indexer returns DBNull for an empty column, which gets these
                        // defaults.
                        info.Id = row["num_doc"] != DBNull.Value ? Convert.ToInt32(row["num_doc"]) : 0;
                        info.RFC = row["rfc"] != DBNull.Value ? row["rfc"].ToString() : "";
                        // OperationType and NextFolio fall back to 1 and OmitirFactura to true,
                        // unlike the other columns, which fall back to zero, false or empty.
                        info.OperationType = row["operationtype"] != DBNull.Value ? Convert.ToInt32(row["operationtype"]) : 1;
                        info.Serie = row["series"] != DBNull.Value ? row["series"].ToString().Trim() : "";
                        info.Active = row["active"] != DBNull.Value ? Convert.ToBoolean(row["active"]) : false;
                        info.NextFolio = row["nextFolio"] != DBNull.Value ? Convert.ToInt64(row["nextFolio"]) : 1;
                        info.BookId = row["BookId"] != DBNull.Value ? Convert.ToInt32(row["BookId"]) : 0;
                        info.IsRetencion = row["IsRetencion"] != DBNull.Value ? Convert.ToBoolean(row["IsRetencion"]) : false;
                        info.TimbraFactura = row["TimbraFactura"] != DBNull.Value ? row["TimbraFactura"].ToString() : "";
                        info.OmitirFactura = row["OmitirFactura"] != DBNull.Value ? Convert.ToBoolean(row["OmitirFactura"]) : true;
                        list.Add(info);
                    }
                }
                return list;
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        /// <summary>
        /// Every row returned here must carry each column GetSeries reads, or its indexer throws.
        /// </summary>
        public DataTable GetSeriesTable()
        {
            try
            {
                CLS_MAESTRA BooksDAL = new CLS_MAESTRA { ConnectionString = this.ConnectionString };
                string formName = BooksDAL.GetHeaderTableName(m_BookNamePrefix);
                return SqlHelper.ExecuteDatatable(string.Format("select * from {0} where (num_doc>0) and (Active=1)", formName), this.ConnectionString);
            }
            catch (Exception e)
            {
                throw e;
            }
        }

    }
}
