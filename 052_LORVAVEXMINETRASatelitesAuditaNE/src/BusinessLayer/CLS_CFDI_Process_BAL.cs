using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The repair processes of a project's SAT CFDI, written from their caller, AuditaNET's fix-process window
    /// (xANU410010, process "NUM_DOC Duplicado"), which runs them on each project it lists, through the project's
    /// connection string: whether CFDI of the SAT master share a document number (NUM_DOC), and their renumbering.
    /// </summary>
    public class CLS_CFDI_Process_BAL
    {
        /// <summary>The project database's connection string; empty takes the system database's.</summary>
        public string ConnectionString { get; set; }

        private string Connection => string.IsNullOrEmpty(ConnectionString) ? PROCNASA.GLOBAL.CONFIG.SystemConnectionString : ConnectionString;

        private string MasterTable()
        {
            string table = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = Connection }.GetHeaderTableName(new CLS_gMaestraSAT_DAL().BookName);
            if (string.IsNullOrEmpty(table))
                throw new Exception("No se encontró la tabla de la maestra SAT del proyecto.");
            return table;
        }

        /// <summary>The CFDI (NUM_DOC, UUIDSAT) whose NUM_DOC another CFDI of the SAT master holds, by number and UUID.</summary>
        private DataTable GetDuplicates(string table)
        {
            return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT NUM_DOC, UUIDSAT FROM [{0}] WHERE NUM_DOC IN "
                + "(SELECT NUM_DOC FROM [{0}] WHERE NUM_DOC > 0 GROUP BY NUM_DOC HAVING COUNT(*) > 1) ORDER BY NUM_DOC, UUIDSAT", table), Connection);
        }

        /// <summary>True when two or more CFDI of the SAT master share a NUM_DOC.</summary>
        public bool HasDuplicateCFDIs()
        {
            return GetDuplicates(MasterTable()).Rows.Count > 0;
        }

        /// <summary>
        /// Gives every CFDI that shares its NUM_DOC with one before it (by UUID) a number of its own, past the master's
        /// last; reports each one on CallBack. Returns what was done, empty when no CFDI shared a number.
        /// </summary>
        public string Fix_DuplicateCFDIs(CLS_BackgroundCallBack CallBack)
        {
            string table = MasterTable();
            DataTable duplicates = GetDuplicates(table);
            if (duplicates.Rows.Count == 0)
                return string.Empty;
            int next = Convert.ToInt32(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(string.Format("SELECT COALESCE(MAX(NUM_DOC), 0) FROM [{0}]", table), Connection));
            int renumbered = 0;
            object previous = null;
            foreach (DataRow row in duplicates.Rows)
            {
                // The first CFDI of each number keeps it.
                if (!Equals(row["NUM_DOC"], previous))
                {
                    previous = row["NUM_DOC"];
                    continue;
                }
                next++;
                using (SqlCommand cmd = new SqlCommand(string.Format("UPDATE [{0}] SET NUM_DOC = @Nuevo WHERE NUM_DOC = @Anterior AND UUIDSAT = @UUID", table)))
                {
                    cmd.Parameters.AddWithValue("@Nuevo", next);
                    cmd.Parameters.AddWithValue("@Anterior", row["NUM_DOC"]);
                    cmd.Parameters.AddWithValue("@UUID", row["UUIDSAT"]);
                    PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(cmd, Connection);
                }
                renumbered++;
                CallBack?.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", MssgGral = string.Format("CFDI {0}: NUM_DOC {1} -> {2}", row["UUIDSAT"], row["NUM_DOC"], next) });
            }
            return string.Format("Se asignó un NUM_DOC nuevo a {0} CFDI duplicados", renumbered);
        }
    }
}
