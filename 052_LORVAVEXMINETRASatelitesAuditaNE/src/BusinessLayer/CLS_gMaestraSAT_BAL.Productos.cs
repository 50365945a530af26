using System.Collections;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The automatic product keys of AuditaNET's option ANBH, written from its caller (CLS_MenuOptions.SetCodesToProducts):
    /// the concepts of the SAT vouchers that carry no product key (imported as the product "Sin clasificar") get one
    /// key for each description, AUT followed by a number after the highest given so far, and each key is added to
    /// the products' book with that description.
    /// </summary>
    public partial class CLS_gMaestraSAT_BAL
    {
        public const string AutomaticKeyPrefix = "AUT";

        public bool SetCodesToProducts()
        {
            string connection = string.IsNullOrEmpty(ConnectionString) ? PROCNASA.GLOBAL.CONFIG.SystemConnectionString : ConnectionString;
            CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA books = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = connection };
            string concepts = books.GetDetailTableName("gComprobanteSATENC");
            string products = books.GetHeaderTableName("eProduct");
            if (string.IsNullOrEmpty(concepts) || string.IsNullOrEmpty(products))
                return false;

            int last = 0;
            foreach (DataRow row in PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT Clave FROM {0} WHERE Clave LIKE 'AUT%'", products), connection).Rows)
            {
                int number;
                if (int.TryParse(row["Clave"].ToString().Substring(AutomaticKeyPrefix.Length), out number) && number > last)
                    last = number;
            }

            var fields = new EntityObjects.CLS_gComprobanteDetalleSATFieldNames();
            DataTable pending = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT DISTINCT {1} FROM {0} WHERE COALESCE({2}, '') = '' AND COALESCE({1}, '') <> ''", concepts, fields.Descripcion, fields.NoIdentificacion), connection);
            foreach (DataRow row in pending.Rows)
            {
                string description = row[fields.Descripcion].ToString();
                string key = AutomaticKeyPrefix + (++last).ToString("000000");
                PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("UPDATE {0} SET {2} = @Clave WHERE COALESCE({2}, '') = '' AND {1} = @Descripcion", concepts, fields.Descripcion, fields.NoIdentificacion),
                    new Hashtable { { "@Clave", key }, { "@Descripcion", description } }, connection, 900);
                List<CLS_FieldValues> values = new List<CLS_FieldValues>
                {
                    new CLS_FieldValues("Clave", key, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text),
                    new CLS_FieldValues("Descripcion", description, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text),
                };
                CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook("eProduct", values, null, connection);
            }
            return true;
        }
    }
}
