/*
 * Loads the active series rows of the "Aud_Series" book and turns them into CLS_SerieInfo objects.
 * GetSeries calls GetSeriesTable, which resolves the book's table name through CLS_MAESTRA and
 * selects rows with num_doc > 0 and Active = 1. GetSeries then maps each row and puts a default in
 * place of every DBNull column. ConnectionString comes from CONFIG when that setting is non-empty;
 * otherwise it must be assigned before use.
 */
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Common;


using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;

using System.Data.SqlClient;

using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    class CLS_SerieDAL
    {
        #region


        public const string m_BookNamePrefix = "Aud_Series";

        #endregion

        #region Properties

        public string ConnectionString {get; set;}

        #endregion

        
        #region Attributes

        private string TableName = string.Empty;

        #endregion

        #region Constructors

        public CLS_SerieDAL()
        {
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                this.ConnectionString = CONFIG.SystemConnectionString;
            }
        }

        #endregion

        #region Methods


        #region Retrieve entity/entities methods
        /// <summary>
        /// Returns an empty list, not null, when the query yields no rows; exceptions are rethrown
        /// to the caller.
        /// </summary>
        public List<CLS_SerieInfo> GetSeries()
        {
            try
            {
                DataTable datSeries = GetSeriesTable();
                List<CLS_SerieInfo> Result = new List<CLS_SerieInfo>();
                CLS_SerieInfo Info;

                if (datSeries != null && datSeries.Rows.Count > 0)
                {
                    foreach (DataRow drSeries in datSeries.Rows)
                    {
                         Info = new CLS_SerieInfo();
                        
                         // DataRow indexers return DBNull.Value rather than null for empty
                         // columns, so empty columns are detected as DBNull and get these defaults.
                         Info.Id = drSeries["num_doc"] is DBNull ? 0 : Convert.ToInt32(drSeries["num_doc"]);
                         Info.RFC = drSeries["rfc"] is DBNull ? "" : drSeries["rfc"].ToString();
                         // The defaults vary by column: a missing OperationType or NextFolio
                         // becomes 1, a missing OmitirFactura becomes true, text columns become ""
                         // and the other flags become false. Serie text is also trimmed of
                         // surrounding spaces.
                         Info.OperationType = drSeries["operationtype"] is DBNull ? 1 : Convert.ToInt32(drSeries["operationtype"]);
                         Info.Serie = drSeries["series"] is DBNull ? "" : drSeries["series"].ToString().Trim();
                         Info.Active = drSeries["active"] is DBNull ? false : Convert.ToBoolean(drSeries["active"]);
                         Info.NextFolio = drSeries["nextFolio"] is DBNull ? 1 : Convert.ToInt64(drSeries["nextFolio"]);
                         Info.BookId = drSeries["BookId"] is DBNull ? 0 : Convert.ToInt32(drSeries["BookId"]);
                         Info.IsRetencion = drSeries["IsRetencion"] is DBNull ? false : Convert.ToBoolean(drSeries["IsRetencion"]);
                         Info.TimbraFactura = drSeries["TimbraFactura"] is DBNull ? "" : drSeries["TimbraFactura"].ToString();
                         Info.OmitirFactura = drSeries["OmitirFactura"] is DBNull ? true : Convert.ToBoolean(drSeries["OmitirFactura"]);
                        
                         Result.Add(Info);
                    }
                }
                return Result;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public DataTable  GetSeriesTable()
        {
            try
            { 

                CLS_MAESTRA dbMaestra_DAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                string tableName =  dbMaestra_DAL.GetHeaderTableName(m_BookNamePrefix);

                // Series with Active = 0 or a num_doc that isn't positive never reach GetSeries.
                string sql = string.Format("select * from {0} where (num_doc>0) and (Active=1)", tableName);
                DataTable datSeries = SqlHelper.ExecuteDatatable(sql, this.ConnectionString);
                return datSeries;
          }
          catch (Exception ex)
          {
                throw ex;
          }
            
        }
        #endregion

        #endregion
    }
}
