using System;
using System.Collections;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;

namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    /// <summary>
    /// Log of the scheduled documents: the steps their user requests go through.
    /// </summary>
    public class CLS_ScheduledDocumentLog_BAL
    {
        public const string BookName = "ScheduledDocumentLog";
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_BookTable Table;

        public CLS_ScheduledDocumentLog_BAL(string ConnectionString = "")
        {
            Table = new CLS_BookTable(BookName, ConnectionString);
        }

        /// <summary>
        /// Adds a step to the log of the request's scheduled document. With findLast, the last
        /// row of the same request and step is updated instead (its attempt count goes up), so a
        /// step that repeats is kept once with its latest message and time.
        /// </summary>
        public CLS_ScheduledDocumentLog_Info SaveLog(CLS_SolicitudUsuario_Info userRequest, eLogType logType, string step, string message, bool findLast = false, eLogLevel logLevel = eLogLevel.UserAndSupport)
        {
            if (userRequest == null)
                throw new ArgumentNullException(nameof(userRequest));

            CLS_ScheduledDocumentLog_Info log = null;
            if (findLast)
                log = CLS_BookTable.ToObject<CLS_ScheduledDocumentLog_Info>(Table.SelectFirst("Request = @Request AND DescriptionStep = @Step", new Hashtable { { "@Request", userRequest.IdInterno }, { "@Step", step } }, "NUM_DOC DESC"));

            if (log == null)
                log = new CLS_ScheduledDocumentLog_Info();

            log.ScheduledDocumentId = userRequest.ScheduledDocumentID;
            log.ProjectId = userRequest.IdProject;
            log.RFC = userRequest.NombreProyecto;
            log.Request = userRequest.IdInterno;
            log.StartDate = userRequest.FechaInicial;
            log.EndDate = userRequest.FechaFinal;
            log.Date = DateTime.Now;
            log.DescriptionStep = step;
            log.ErrorMessage = message;
            log.NumberAttempt++;
            log.LogType = logType;
            log.LogLevel = logLevel;
            log.Id = Table.Save(log.Id, CLS_BookTable.ToFields(log));
            return log;
        }

        /// <summary>
        /// Log rows of a scheduled document, oldest first; onlySupport keeps the support-level
        /// rows only, otherwise the rows meant for the user.
        /// </summary>
        public DataTable GetLogBySchedulingDocumentId(int SchedulingDocumentId, bool onlySupport)
        {
            return Table.Select("ScheduledDocumentId = @Id AND " + (onlySupport ? "LogLevel <> @User" : "LogLevel <> @Support"),
                new Hashtable { { "@Id", SchedulingDocumentId }, { "@User", (int)eLogLevel.User }, { "@Support", (int)eLogLevel.Support } }, "NUM_DOC");
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(CLS_ScheduledDocumentLog_Info));
        }
    }
}
