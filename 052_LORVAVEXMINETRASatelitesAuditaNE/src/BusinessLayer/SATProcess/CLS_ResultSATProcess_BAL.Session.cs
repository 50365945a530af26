using System;
using System.Text;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    /// <summary>
    /// The members that AuditaNET's result window of a SAT-portal session (xANR120011) calls, written from it: the
    /// session's stored result, its saving (the folio of the mail's subject) and the mail body whose @-tokens the
    /// window replaces.
    /// </summary>
    public partial class CLS_ResultSATProcess_BAL
    {
        /// <summary>The latest result stored for the session, or null.</summary>
        public CLS_ResultSATProcess_Info GetEntityObjectBySessionId(int SessionId)
        {
            return new CLS_ResultSATProcess_DAL().GetEntityObjectBySessionId(SessionId);
        }

        /// <summary>Stores the result: a new one (Id 0) is inserted, a stored one rewritten. Returns its folio (NUM_DOC).</summary>
        public int Save(CLS_ResultSATProcess_Info Info)
        {
            var dal = new CLS_ResultSATProcess_DAL();
            if (Info.Id > 0)
            {
                dal.Update(Info);
                return Info.Id;
            }
            Info.Id = dal.Insert(Info);
            return Info.Id;
        }

        /// <summary>The HTML body of the session's result mail, with the tokens that the window fills.</summary>
        public string GetEmailBodyResult01()
        {
            var body = new StringBuilder();
            body.AppendLine("<p>Informe de descarga de AuditaNET, folio <strong>@FOLIO</strong>.</p>");
            body.AppendLine("<p>Empresa: <strong>@EMPRESA</strong> (@RFC)<br/>Usuario: @USER</p>");
            body.AppendLine("<table border=\"1\" cellpadding=\"4\" cellspacing=\"0\">");
            body.AppendLine("<tr><td>Periodo buscado</td><td>@FHAINI - @FHAFIN</td></tr>");
            body.AppendLine("<tr><td>Inicio del proceso</td><td>@INIPROCESS</td></tr>");
            body.AppendLine("<tr><td>Fin del proceso</td><td>@FINPROCESS</td></tr>");
            body.AppendLine("<tr><td>Duración</td><td>@DURACION</td></tr>");
            body.AppendLine("<tr><td>Comprobantes encontrados</td><td>@FINDED</td></tr>");
            body.AppendLine("<tr><td>Cancelados emitidos</td><td>@CANC_ISSUED</td></tr>");
            body.AppendLine("<tr><td>Cancelados recibidos</td><td>@CANC_RECEIVED</td></tr>");
            body.AppendLine("<tr><td>Comprobantes descargados</td><td>@DOWNLOADED</td></tr>");
            body.AppendLine("<tr><td>Comprobantes importados</td><td>@IMPORTED</td></tr>");
            body.AppendLine("<tr><td>Promedio</td><td>@DAY<br/>@HOUR<br/>@MINUTE</td></tr>");
            body.AppendLine("</table>");
            body.AppendLine("<p>@COMMENTS</p>");
            return body.ToString();
        }

        /// <summary>
        /// Stores the result row of a SAT-portal session as it starts (AuditaNET's portal download windows call it
        /// once the process row has its Id): the process's settings, keyed by the process Id as its session.
        /// Returns the result's folio.
        /// </summary>
        public static int SaveFomSATProcess(CLS_SATProcess_Info Process)
        {
            var info = new CLS_ResultSATProcess_Info
            {
                SessionId = Process.Id, ProcessUser = Process.ProcessUser, InitialDate = Process.InitialDate,
                FinalDate = Process.FinalDate, StartOn = Process.StartOn, EndOn = Process.EndOn,
                SaveInvoice = Process.SaveInvoice, SaveReceived = Process.SaveReceived, Complement = Process.Complement,
                Overwrite = Process.Overwrite, ImportClients = Process.ImportClients, ImportSuppliers = Process.ImportSuppliers,
                ImportProducts = Process.ImportProducts, ImportEmployes = Process.ImportEmployes,
                ImportSuplierProduct = Process.ImportSuplierProduct, ImportEmployesProduct = Process.ImportEmployesProduct,
                KeepFiles = Process.KeepFiles, Comments = Process.Comments
            };
            return new CLS_ResultSATProcess_BAL().Save(info);
        }
    }
}
