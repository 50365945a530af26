using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper.Catalogos
{
    /// <summary>
    /// The suppliers that Paper's comparison leaves out (book ExcluirProveedoresAndErrores, the columns of
    /// CLS_ExcluirProveedoresAndErrores_Info), written from its caller, AuditaNET's excluded suppliers window xANP100036,
    /// which lists them, adds the suppliers it imports that are not yet there, and deletes the ones checked.
    /// </summary>
    public class CLS_ExcluirProveedoresAndErroresBAL
    {
        public const string BookName = "ExcluirProveedoresAndErrores";

        private static string Connection => PROCNASA.GLOBAL.CONFIG.SystemConnectionString;

        private static string HeaderTable()
        {
            return new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = Connection }.GetHeaderTableName(BookName);
        }

        /// <summary>The excluded suppliers, with their NUM_DOC; an empty table while the book is missing.</summary>
        public DataTable GetExclusionProveedor()
        {
            string table = HeaderTable();
            if (string.IsNullOrEmpty(table))
                return new DataTable();
            return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM [{0}] WHERE NUM_DOC > 0 ORDER BY NUM_DOC", table), Connection);
        }

        /// <summary>How many excluded entries hold the supplier (by its RFC and number); 0 when none does.</summary>
        public int ValidarProveedorExcluido(string RFC, string NumProveedor)
        {
            string table = HeaderTable();
            if (string.IsNullOrEmpty(table))
                return 0;
            DataTable dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT COUNT(*) FROM [{0}] WHERE NUM_DOC > 0 AND RFCProveedor = @RFC AND NumProveedor = @NumProveedor", table),
                new Hashtable { { "@RFC", RFC ?? string.Empty }, { "@NumProveedor", NumProveedor ?? string.Empty } }, Connection, 90);
            return dt == null || dt.Rows.Count == 0 ? 0 : Convert.ToInt32(dt.Rows[0][0]);
        }

        /// <summary>An entry without id is added, one with id updated; returns its id.</summary>
        public int Save(CLS_ExcluirProveedoresAndErrores_Info Info)
        {
            List<CLS_FieldValues> values = new List<CLS_FieldValues>
            {
                new CLS_FieldValues("NumProveedor", Info.NumProveedor ?? string.Empty, FieldType.varchar),
                new CLS_FieldValues("RFCProveedor", Info.RFCProveedor ?? string.Empty, FieldType.varchar),
                new CLS_FieldValues("Proveedor", Info.Proveedor ?? string.Empty, FieldType.varchar),
                new CLS_FieldValues("MotivoExclusion", Info.MotivoExclusion ?? string.Empty, FieldType.varchar),
                new CLS_FieldValues("TipoExclusion", Info.TipoExclusion ?? string.Empty, FieldType.varchar),
            };
            if (Info.Id > 0)
            {
                CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, values, null, Info.Id, Connection);
                return Info.Id;
            }
            return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, values, null, Connection);
        }

        /// <summary>Removes the entry (its NUM_DOC turns negative, as the books' deletions do); returns the rows changed.</summary>
        public int Delete(int Id)
        {
            string table = HeaderTable();
            if (string.IsNullOrEmpty(table))
                return 0;
            using (System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand(string.Format("UPDATE [{0}] SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = @Id", table)))
            {
                cmd.Parameters.AddWithValue("@Id", Id);
                return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(cmd, Connection);
            }
        }
    }
}
