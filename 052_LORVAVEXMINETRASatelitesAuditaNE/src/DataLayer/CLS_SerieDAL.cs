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
    /// <summary>
    /// Reads the invoice series from the Aud_Series book.
    /// </summary>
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
        /// Returns an empty list, never null, when there are no active series.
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
                        // A DataRow indexer returns DBNull rather than null, so these defaults
                        // apply only in cases the checks catch. A DBNull value still reaches
                        // Convert and can throw.
                        info.Id = row["num_doc"] != null ? Convert.ToInt32(row["num_doc"]) : 0;
                        info.RFC = row["rfc"] != null ? row["rfc"].ToString() : "";
                        info.OperationType = row["operationtype"] != null ? Convert.ToInt32(row["operationtype"]) : 1;
                        info.Serie = row["series"] != null ? row["series"].ToString().Trim() : "";
                        info.Active = row["active"] != null ? Convert.ToBoolean(row["active"]) : false;
                        info.NextFolio = row["nextFolio"] != null ? Convert.ToInt64(row["nextFolio"]) : 1;
                        info.BookId = row["BookId"] != null ? Convert.ToInt32(row["BookId"]) : 0;
                        info.IsRetencion = row["IsRetencion"] != null ? Convert.ToBoolean(row["IsRetencion"]) : false;
                        info.TimbraFactura = row["TimbraFactura"] != null ? row["TimbraFactura"].ToString() : "";
                        info.OmitirFactura = row["OmitirFactura"] != null ? Convert.ToBoolean(row["OmitirFactura"]) : true;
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

        public DataTable GetSeriesTable()
        {
            try
            {
                CLS_MAESTRA BooksDAL = new CLS_MAESTRA { ConnectionString = this.ConnectionString };
                string formName = BooksDAL.GetHeaderTableName(m_BookNamePrefix);
                // Only live (num_doc>0) and active series are returned.
                return SqlHelper.ExecuteDatatable(string.Format("select * from {0} where (num_doc>0) and (Active=1)", formName), this.ConnectionString);
            }
            catch (Exception e)
            {
                throw e;
            }
        }

    }
}
