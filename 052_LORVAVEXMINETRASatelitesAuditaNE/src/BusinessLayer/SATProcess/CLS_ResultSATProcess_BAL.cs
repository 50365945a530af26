using System.Data;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    /// <summary>
    /// The results of the SAT-portal sessions (book of CLS_ResultSATProcess_DAL, the columns it reads), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public partial class CLS_ResultSATProcess_BAL
    {
        /// <summary>The found, downloaded and imported counts of the session, taken again from its CFDI.</summary>
        public static void UpdateAmounts(int SessionId)
        {
            CLS_ResultSATProcess_DAL.UpdateAmounts(SessionId);
        }

        /// <summary>The stored result of a session, by its document number (the retry of an import reads its session from it).</summary>
        public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_ResultSATProcess_Info GetEntityObject(int num_doc)
        {
            return new CLS_ResultSATProcess_DAL().GetEntityObject(num_doc);
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, CLS_ResultSATProcess_DAL.BookName, "Resultados de los procesos del portal del SAT", "ProcessUser", "InitialDate:FECHA", "FinalDate:FECHA", "SaveInvoice:SINO", "SaveReceived:SINO", "Complement", "StartOn:FECHA", "EndOn:FECHA", "SearchFinished:SINO", "DownloadFinished:SINO", "ImportFinished:SINO", "AmountFind:NUMERO", "AmountDownload:NUMERO", "AmountImport:NUMERO", "Overwrite:SINO", "ImportClients:SINO", "ImportSuppliers:SINO", "ImportProducts:SINO", "ImportEmployes:SINO", "ImportSuplierProduct:SINO", "ImportEmployesProduct:SINO", "Cookie", "Comments", "ImportFinished2:SINO", "CancIssued:NUMERO", "CancReceived:NUMERO", "Duracion", "AproxD", "AproxH", "AproxM", "KeepFiles:SINO", "RetryImport:SINO", "RetryImportReceived:SINO", "SessionId", "CFDIStatus", "CancellationStatus");
        }

        /// <summary>The default subset over the whole book.</summary>
        public CLS_SubsetInfo GetOrCreateDefaultSubset()
        {
            return CLS_SATBookBuilder.GetOrCreateSubset("ResultSATProcess", CLS_ResultSATProcess_DAL.BookName, "Resultados de los procesos del SAT");
        }

        /// <summary>
        /// Mails the result of an imported download request (its dates, RFCs and the CFDI imported) through the SMTP
        /// server of the client configuration: to Email or, when none is given and the mail is not private, to the SMTP
        /// account itself. Without a configuration or a valid address nothing is sent.
        /// </summary>
        public static void sendEmail(string Email, CLS_SolicitudInfo SolicitudInfo, DataTable dtImported, bool bPrivateMail)
        {
            CLS_EstuderConfigurationInfo smtp = new CLS_ClientConfiguration().GetConfig();
            if (smtp == null || SolicitudInfo == null)
                return;
            string to = string.IsNullOrWhiteSpace(Email) && !bPrivateMail ? smtp.SmtpLogin : Email;
            if (string.IsNullOrWhiteSpace(to) || !CLS_Email.IsValidEmailAddress(to))
                return;
            string body = string.Format("<p>Solicitud {0} del {1:dd/MM/yyyy} al {2:dd/MM/yyyy}, emisor {3}, receptor {4}: {5} CFDI importados.</p>",
                SolicitudInfo.IdSolicitud, SolicitudInfo.FechaInicial, SolicitudInfo.FechaFinal, SolicitudInfo.RFCEmisor, SolicitudInfo.RFCReceptor,
                dtImported == null ? 0 : dtImported.Rows.Count);
            CLS_Email.SendEmailMessage(smtp.SmtpServer, smtp.SmtpPort, smtp.SmtpLogin, smtp.SmtpPass, smtp.SmtpLogin,
                Properties.Resources.ProgramName, new[] { to }, "Resultado de la solicitud de descarga", body);
        }
    }
}
