using System;
using System.ServiceModel;
using LORVAVEX.EVRERA.BusinessLayer;
using SATProcessCore.EntityObjects.Management;
using SATProcessCore.SATProcessWS;
using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global.Authorization;

namespace SATProcessCore.BusinessLayer.Management
{
    /// <summary>
    /// Project configuration kept by the SATProcess web service: which project is the central
    /// monitor and which projects it monitors, with their connection strings.
    /// </summary>
    public class CLS_ProjectManager_BAL
    {
        private SATProcessServiceClient _SATProcessWS;

        /// <summary>
        /// Client of the SATProcess web service (endpoint of the configuration), signed in with
        /// the service credentials.
        /// </summary>
        public SATProcessServiceClient SATProcessWS
        {
            get
            {
                if (_SATProcessWS == null)
                {
                    var factory = new CLS_CustomChannelFactory<ISATProcessService>();
                    var credentials = new SATProcessWSCredentials();
                    _SATProcessWS = new SATProcessServiceClient(factory.Endpoint.Binding, factory.Endpoint.Address);
                    _SATProcessWS.ClientCredentials.UserName.UserName = credentials.Username;
                    _SATProcessWS.ClientCredentials.UserName.Password = credentials.Password;
                }
                return _SATProcessWS;
            }
        }

        /// <summary>
        /// Configuration of the project: itself, its central project and the projects the central
        /// one holds. Null when the service does not know the project.
        /// </summary>
        public ProjectConfig GetConfiguration(string userInitials, int projectId)
        {
            CLS_ProjectConfiguration_Info current = SATProcessWS.GetProject(projectId);
            if (current == null)
                return null;
            CLS_ProjectConfiguration_Info central = current.IsCentral ? current : SATProcessWS.GetProject(current.CentralProjectId);

            ProjectConfig config = new ProjectConfig
            {
                CurrentProjectId = current.ProjectId,
                CurrentConnectionString = current.ConnectionString,
                CentralProjectId = central?.ProjectId ?? current.CentralProjectId,
                CentralConnectionString = central?.GlobalConnectionString,
                Monitored = current.Monitored,
                IsCentral = current.IsCentral,
                HasSatProcess = true,
                License = current.License
            };
            foreach (CLS_ProjectConfiguration_Info project in SATProcessWS.GetProjects(config.CentralProjectId, false) ?? new CLS_ProjectConfiguration_Info[0])
                config.ProjectsTable.Rows.Add(project.ProjectId, string.Empty, project.ConnectionString);
            return config;
        }
    }
}
