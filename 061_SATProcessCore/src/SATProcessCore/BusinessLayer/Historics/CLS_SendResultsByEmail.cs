using System.Collections.Generic;
using System.Text;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.EntityObjects.Historics;
using SATProcessCore.EntityObjects.Permissions;
using static LORVAVEX.EVRERA.GLOBAL;

namespace SATProcessCore.BusinessLayer.Historics
{
    /// <summary>
    /// E-mails the results of one historic analysis execution (its date, status and each
    /// project's analysis result) through the SMTP server of the client configuration, and marks
    /// the execution as e-mailed.
    /// </summary>
    public class CLS_SendResultsByEmail
    {
        public void SendEmail(string email, int executionId)
        {
            if (string.IsNullOrWhiteSpace(email))
                return;
            CLS_HistoricalExecutionLog_BAL executionLogBAL = new CLS_HistoricalExecutionLog_BAL();
            CLS_HistoricalExecutionLog_Info execution = executionLogBAL.GetEntityObject(executionId);
            if (execution == null)
                return;
            CLS_EstuderConfigurationInfo smtp = new CLS_ClientConfiguration().GetConfig();
            if (smtp == null)
                return;

            StringBuilder body = new StringBuilder();
            body.AppendFormat("<p>Ejecución del análisis histórico del {0:dd/MM/yyyy HH:mm}: {1}</p>", execution.ExecutionDate, execution.Status ? "completa" : "incompleta");
            body.Append("<table><tr><th>Proyecto</th><th>Análisis</th><th>Resultado</th><th>Resuelto</th></tr>");
            List<Project> projects = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance().GetByUserInitials(gUsuario.Iniciales, "")?.Projects ?? new List<Project>();
            foreach (Project project in projects)
            {
                CLS_Analysis_Info analysis = new CLS_Analysis_BAL(project.EbookConnectionString).GetAnalysisByExecutionID(executionId, false);
                if (analysis == null || analysis.IsNullObject)
                    continue;
                body.AppendFormat("<tr><td>{0}</td><td>{1}</td><td>{2}</td><td>{3}</td></tr>", project.Name, analysis.ExecutedAnalysis, analysis.Result, analysis.Solved ? "Sí" : "No");
            }
            body.Append("</table>");

            CLS_Email.SendEmailMessage(smtp.SmtpServer, smtp.SmtpPort, smtp.SmtpLogin, smtp.SmtpPass, smtp.SmtpLogin,
                Properties.Resources.ProgramName, new[] { email }, "Resultados del análisis histórico", body.ToString());
            execution.SendedEmail = true;
            executionLogBAL.Save(execution);
        }
    }
}
