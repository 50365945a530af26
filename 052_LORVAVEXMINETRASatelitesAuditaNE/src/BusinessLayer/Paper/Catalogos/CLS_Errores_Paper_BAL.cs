using System;
using System.Collections;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper.Catalogos
{
    /// <summary>
    /// Paper's catalogue of errors (book Errores_Paper: Codigo, Descripcion, Motivo), written from its caller, AuditaNET's
    /// comparison window xANP100017, which reads an error by its code to leave it out of the errors it lists.
    /// </summary>
    public class CLS_Errores_Paper_BAL
    {
        public const string BookName = "Errores_Paper";

        private static string Connection => PROCNASA.GLOBAL.CONFIG.SystemConnectionString;

        /// <summary>The error of the code; one holding only the code (empty texts) while the catalogue lacks it.</summary>
        public CLS_Errores_Paper_Info GetEntityObject(string Codigo)
        {
            CLS_Errores_Paper_Info info = new CLS_Errores_Paper_Info { Codigo = Codigo, Descripcion = string.Empty, Motivo = string.Empty };
            string table = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = Connection }.GetHeaderTableName(BookName);
            if (string.IsNullOrEmpty(table))
                return info;
            DataTable dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM [{0}] WHERE NUM_DOC > 0 AND Codigo = @Codigo", table),
                new Hashtable { { "@Codigo", Codigo ?? string.Empty } }, Connection, 90);
            if (dt == null || dt.Rows.Count == 0)
                return info;
            DataRow row = dt.Rows[0];
            info.Id = Convert.ToInt32(row["NUM_DOC"]);
            info.Descripcion = Convert.ToString(row["Descripcion"]);
            info.Motivo = Convert.ToString(row["Motivo"]);
            return info;
        }
    }
}
