using System.Collections.Generic;
using System.IO;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP
{
    /// <summary>
    /// The suppliers of the ERP, written from the installer (ChkAuditaNET), which creates its book from GetBookStructure,
    /// and from AuditaNET's vendor-master load (ANEN), which empties the book and fills it from the ERP's file.
    /// </summary>
    public class CLS_SupplierERP_BAL
    {
        public const string BookName = "SupplierERP";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Proveedores del ERP", "RFC", "RazonSocial", "ClaveERP");
        }

        private static string Connection
        {
            get { return PROCNASA.GLOBAL.CONFIG.SystemConnectionString; }
        }

        /// <summary>Removes every supplier of the book.</summary>
        public void Truncate()
        {
            string table = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = Connection }.GetHeaderTableName(BookName);
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(string.Format("DELETE FROM {0} WHERE NUM_DOC > 0", table), Connection);
        }

        /// <summary>
        /// Adds the suppliers of the ERP's vendor-master file: one a line, RFC, business name and the ERP's key, separated
        /// by tabs, '|', ';' or ','; a first line naming the RFC column is a header. Returns how many were added.
        /// </summary>
        public int ImportSupplierERP(string FileName)
        {
            int added = 0;
            foreach (string line in File.ReadAllLines(FileName))
            {
                if (string.IsNullOrWhiteSpace(line))
                    continue;
                string[] fields = line.Split('\t', '|', ';', ',');
                if (added == 0 && fields[0].Trim().ToUpperInvariant() == "RFC")
                    continue;
                List<CLS_FieldValues> values = new List<CLS_FieldValues>();
                values.Add(new CLS_FieldValues("RFC", fields[0].Trim(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar));
                values.Add(new CLS_FieldValues("RazonSocial", fields.Length > 1 ? fields[1].Trim() : "", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar));
                values.Add(new CLS_FieldValues("ClaveERP", fields.Length > 2 ? fields[2].Trim() : "", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar));
                CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, values, null, Connection);
                added++;
            }
            return added;
        }
    }
}
