using System.Collections;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper.Catalogos
{
    /// <summary>
    /// Paper's directory of contacts (book PContacto: NivelDeEscalacion, ProfitCenterMX20, ProfitCenterMX16, Planta,
    /// Contacto, Telefono, Correo), written from its callers in AuditaNET: the catalogues' import window xANP100018, which
    /// empties the book before it loads a contacts file, and the comparison window xANP100017, which copies the contacts
    /// of a level and profit centre on its notification mails.
    /// </summary>
    public class CLS_PDirectorio_BAL
    {
        public const string BookName = "PContacto";

        private static string Connection => PROCNASA.GLOBAL.CONFIG.SystemConnectionString;

        private static string HeaderTable()
        {
            return new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = Connection }.GetHeaderTableName(BookName);
        }

        /// <summary>Removes every contact; returns how many rows went (0 while the book is missing).</summary>
        public int TruncateBook()
        {
            string table = HeaderTable();
            if (string.IsNullOrEmpty(table))
                return 0;
            return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(string.Format("DELETE FROM [{0}]", table), Connection);
        }

        /// <summary>
        /// The contacts of an escalation level whose profit centre in the company (MX20 or MX16, the book's two profit
        /// centre columns) is PC; the columns NivelDeEscalacion, Planta, Contacto and Correo, in that order (the mail
        /// address is the fourth).
        /// </summary>
        public DataTable CargarListaContactosbyNiveles(int NivelEscalacion, string CompanyCode, string PC)
        {
            const string Columns = "NivelDeEscalacion, Planta, Contacto, Correo";
            string table = HeaderTable();
            if (string.IsNullOrEmpty(table))
            {
                DataTable empty = new DataTable();
                foreach (string column in Columns.Split(','))
                    empty.Columns.Add(column.Trim());
                return empty;
            }
            return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT {0} FROM [{1}] WHERE NUM_DOC > 0 AND NivelDeEscalacion = @Nivel"
                + " AND (CASE @CompanyCode WHEN 'MX20' THEN ProfitCenterMX20 WHEN 'MX16' THEN ProfitCenterMX16 END) = @PC ORDER BY NUM_DOC", Columns, table),
                new Hashtable { { "@Nivel", NivelEscalacion }, { "@CompanyCode", CompanyCode ?? string.Empty }, { "@PC", PC ?? string.Empty } }, Connection, 90);
        }
    }
}
