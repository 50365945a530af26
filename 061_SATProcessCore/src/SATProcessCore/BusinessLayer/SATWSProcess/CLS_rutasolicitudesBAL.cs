using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.DataLayer.SATWSProcess;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.Properties;

namespace SATProcessCore.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Routes of the SAT requests: which action follows a status (book rutasolicitudes), and the
    /// report that works it out for a request.
    /// </summary>
    public class CLS_rutasolicitudesBAL
    {
        /// <summary>
        /// Report whose procedure (usp_RPT_GETNEXTSTEP) gives the next action of a request.
        /// </summary>
        public const string GetNextStepReport = "GETNEXTSTEP";
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_rutasolicitudesDAL RutasDAL;

        public string ConnectionString { get { return RutasDAL.ConnectionString; } set { RutasDAL.ConnectionString = value; } }

        public CLS_rutasolicitudesBAL(string ConnectionString = "")
        {
            RutasDAL = new CLS_rutasolicitudesDAL(ConnectionString);
        }

        public Acciones GetNextStep(CLS_SolicitudInfo solicitudSAT)
        {
            return RutasDAL.GetNextStep(solicitudSAT);
        }

        /// <summary>
        /// Action routed for a status; Nada when the status has no route.
        /// </summary>
        public Acciones getNextStep(SolicitudSAT.Status estatus)
        {
            CLS_rutasolicitudesInfo route = RutasDAL.getNextStep(estatus);
            return route == null ? Acciones.Nada : route.Accion;
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, CLS_rutasolicitudesDAL.BookName, TemplateVersion,
                "estatus,NUMERO,0", "estatusN,TEXTO,100", "accion,NUMERO,0", "prioridad,NUMERO,0", "resultado,TEXTO,50", "intentos,NUMERO,0", "Tipo_Intento,NUMERO,0", "Total_Intentos,NUMERO,0");
        }

        public DataTable GetDefaultData()
        {
            return CLS_DefaultCatalog.Load("RutaSolicitud_Default.xlsx", Resources.RutaSolicitud_Default);
        }

        /// <summary>
        /// Creates the next-step report (its procedure is usp_RPT_GETNEXTSTEP) when it is missing
        /// or marked to be refreshed by the installer; returns its Id.
        /// </summary>
        public int GetOrCreateGetNextStep()
        {
            CLS_ReportBAL reportBAL = new CLS_ReportBAL() { ConnectionString = ConnectionString };
            CLS_ReportInfo reportInfo = reportBAL.GetReport(GetNextStepReport);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();

            reportInfo.Name = GetNextStepReport;
            reportInfo.Description = "Siguiente acción de una solicitud al SAT";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos;
            reportInfo.SQLStatement = RutasDAL.GetScriptNextStep();

            List<CLS_ReportQuestionInfo> questions = new List<CLS_ReportQuestionInfo>
            {
                new CLS_ReportQuestionInfo { FilterName = "@SOLICITUD_SAT", FilterPrompt = "Solicitud", FieldType = "TEXTO", CompareOperator = "=", Obligatorio = true },
                new CLS_ReportQuestionInfo { FilterName = "@FECHA_SOLICITUD", FilterPrompt = "Fecha de solicitud", FieldType = "FECHA", CompareOperator = "=", Obligatorio = true },
                new CLS_ReportQuestionInfo { FilterName = "@ESTATUS_SOLICITUD", FilterPrompt = "Estatus", FieldType = "NUMERO", CompareOperator = "=", Obligatorio = true },
                new CLS_ReportQuestionInfo { FilterName = "@NIVEL_DIVISION", FilterPrompt = "Nivel de división", FieldType = "NUMERO", CompareOperator = "=", Obligatorio = true }
            };

            int id = 0;
            if (reportInfo.Id <= 0 || reportInfo.ActualizarPorChk)
                id = reportBAL.Save(reportInfo, questions);
            return reportInfo.Id > 0 ? reportInfo.Id : id;
        }
    }
}
