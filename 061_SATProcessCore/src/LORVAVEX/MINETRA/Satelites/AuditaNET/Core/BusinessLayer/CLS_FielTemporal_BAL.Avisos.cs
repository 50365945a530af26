using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The expiry warning of AuditaNET's option ANFS, written from its caller (CLS_MenuOptions.PerformCorreoSellosFiel):
    /// the FIEL of this book and the active seal certificates (CSD) of eFacturas' certificate book that expire within
    /// DiasAvisos days are mailed through the SMTP account of the client configuration, to that account.
    /// </summary>
    public partial class CLS_FielTemporal_BAL
    {
        public bool IsFiel { get; set; }
        public bool IsCSD { get; set; }
        public int DiasAvisos { get; set; }

        /// <summary>The warnings found; the mail goes only when there is at least one and an SMTP account is set.</summary>
        public List<string> CheckAndSendMail()
        {
            string connection = string.IsNullOrEmpty(ConnectionString) ? LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString : ConnectionString;
            DateTime limit = DateTime.Today.AddDays(DiasAvisos);
            List<string> warnings = new List<string>();
            if (IsFiel)
            {
                fielTemporalDAL.ConnectionString = connection;
                CLS_FielTemporalInfo fiel = GetFIELInfo();
                if (fiel != null && fiel.ValidoHasta <= limit)
                    warnings.Add(string.Format("La FIEL del RFC {0} vence el {1:dd/MM/yyyy}.", fiel.RFC, fiel.ValidoHasta));
            }
            if (IsCSD)
            {
                string table = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = connection }.GetHeaderTableName("CERTIFICATEDB");
                if (!string.IsNullOrEmpty(table))
                {
                    DataTable certificates = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT SERIALNUMBER, VALIDTO FROM {0} WHERE ACTIVE = 1", table), connection);
                    foreach (DataRow row in certificates.Rows)
                        if (row["VALIDTO"] != DBNull.Value && Convert.ToDateTime(row["VALIDTO"]) <= limit)
                            warnings.Add(string.Format("El certificado de sello {0} vence el {1:dd/MM/yyyy}.", row["SERIALNUMBER"], Convert.ToDateTime(row["VALIDTO"])));
                }
            }
            if (warnings.Count == 0)
                return warnings;
            CLS_EstuderConfigurationInfo smtp = new CLS_ClientConfiguration().GetConfig();
            if (smtp != null && !string.IsNullOrWhiteSpace(smtp.SmtpLogin) && CLS_Email.IsValidEmailAddress(smtp.SmtpLogin))
                CLS_Email.SendEmailMessage(smtp.SmtpServer, smtp.SmtpPort, smtp.SmtpLogin, smtp.SmtpPass, smtp.SmtpLogin,
                    "AuditaNET", smtp.SmtpLogin, "Vencimiento de FIEL y sellos", string.Join("<br/>", warnings));
            return warnings;
        }
    }
}
