using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.BusinessLayer.SATWSProcess;
using SATProcessCore.BusinessLayer.WebScraping;
using SATProcessCore.EntityObjects.Configuration.Historics;
using SATProcessCore.EntityObjects.Permissions;

namespace SATProcessCore.BusinessLayer.Historics
{
    /// <summary>
    /// What a historic analysis of one project works with: the project and the classes over its
    /// book database.
    /// </summary>
    public class CLS_HistoricProcesses_BAL
    {
        public CLS_HistoricProject_Info HistoricProject { get; private set; }
        public Project CurrentProject { get; private set; }
        public int ProjectID { get { return HistoricProject.ID; } }

        public CLS_Analysis_BAL AnalysisBAL { get; private set; }
        public CLS_AnalysisDetail_BAL AnalysisDetailBAL { get; private set; }
        public CLS_AnalysisLog_BAL LogBAL { get; private set; }
        public CLS_Incidents_BAL IncidentsBAL { get; private set; }
        public CLS_MetadatosHistoricos_BAL HistoricMetadataBAL { get; private set; }
        public CLS_VerificacionCFDIBAL VerificationCFDIBAL { get; private set; }
        public CLS_PhpWebScraping_BAL PhpWebScrapingBAL { get; private set; }
        /// <summary>
        /// Executions of the historic process, in the central database.
        /// </summary>
        public CLS_HistoricalExecutionLog_BAL ExecutionLogBAL { get; private set; }

        public CLS_HistoricProcesses_BAL(CLS_HistoricProject_Info historicProject)
        {
            HistoricProject = historicProject;
            CurrentProject = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance().GetProjectById(historicProject.ID);
            string connectionString = CurrentProject.EbookConnectionString;

            AnalysisBAL = new CLS_Analysis_BAL(connectionString);
            AnalysisDetailBAL = new CLS_AnalysisDetail_BAL(connectionString);
            LogBAL = new CLS_AnalysisLog_BAL(connectionString);
            IncidentsBAL = new CLS_Incidents_BAL(connectionString);
            HistoricMetadataBAL = new CLS_MetadatosHistoricos_BAL(connectionString);
            VerificationCFDIBAL = new CLS_VerificacionCFDIBAL(connectionString);
            PhpWebScrapingBAL = new CLS_PhpWebScraping_BAL(historicProject.ID, connectionString);
            ExecutionLogBAL = new CLS_HistoricalExecutionLog_BAL();
        }
    }
}
