using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using SATProcessCore.EntityObjects.MissingInvoices;
using static LORVAVEX.EVRERA.GLOBAL;

namespace SATProcessCore.DataLayer.MissingInvoices
{
    /// <summary>
    /// Invoices the SAT metadata lists (gMetadatosSAT) whose CFDI is not in gMaestraSAT.
    /// </summary>
    public class CLS_MissingInvoices_DAL
    {
        public string ConnectionString { get; set; }

        public CLS_MissingInvoices_DAL(string ConnectionString)
        {
            this.ConnectionString = string.IsNullOrWhiteSpace(ConnectionString) ? CONFIG.SystemConnectionString : ConnectionString;
        }

        public List<CLS_MissingInvoice_Info> GetMissingIssuedInvoices(DateTime startDate, DateTime endDate, string companyRFC)
        {
            return GetMissing(startDate, endDate, companyRFC, "RFCEmisor", CLS_MissingInvoice_Info.InvoiceType.Issued);
        }

        public List<CLS_MissingInvoice_Info> GetMissingReceivedInvoices(DateTime startDate, DateTime endDate, string companyRFC)
        {
            return GetMissing(startDate, endDate, companyRFC, "RFCReceptor", CLS_MissingInvoice_Info.InvoiceType.Received);
        }

        private List<CLS_MissingInvoice_Info> GetMissing(DateTime startDate, DateTime endDate, string companyRFC, string metadataRfcColumn, CLS_MissingInvoice_Info.InvoiceType type)
        {
            CLS_MAESTRA maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
            string metadata = maestra.GetHeaderTableName("gMetadatosSAT");
            string master = maestra.GetHeaderTableName("gMaestraSAT");
            string sql = string.Format(
                "SELECT M.UUID, M.FechaEmision, M.Estatus FROM {0} M WHERE M.NUM_DOC > 0 AND M.FechaEmision BETWEEN @Start AND @End AND M.{2} = @Rfc " +
                "AND NOT EXISTS (SELECT 1 FROM {1} G WHERE G.NUM_DOC > 0 AND G.UUIDSAT = M.UUID)", metadata, master, metadataRfcColumn);

            DataTable table = SqlHelper.ExecuteDatatable(sql, new Hashtable { { "@Start", startDate }, { "@End", endDate }, { "@Rfc", companyRFC } }, ConnectionString, 900);
            List<CLS_MissingInvoice_Info> missing = new List<CLS_MissingInvoice_Info>();
            if (table == null)
                return missing;
            foreach (DataRow row in table.Rows)
            {
                missing.Add(new CLS_MissingInvoice_Info(row["UUID"].ToString(), Convert.ToDateTime(row["FechaEmision"]), type,
                    row["Estatus"] != DBNull.Value && row["Estatus"].ToString().Trim() == "1"));
            }
            return missing;
        }
    }
}
