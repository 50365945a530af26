/*
 * Gathers the business objects that one project's service work uses and wires each one to either
 * the project database or the central database. The parameterless constructor points
 * EbookConnectionString at CONFIG.SystemConnectionString, gives the request, user, control and
 * status objects an empty string, and leaves ProjectId at 0. The other constructor routes
 * projectConnection and centralConnection object by object and hands pathExecute to the objects
 * that take an execution path.
 */
namespace SATProcessCore.BusinessLayer.Service
{
    using System;
    using static LORVAVEX.EVRERA.GLOBAL;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
    using SATProcessCore.BusinessLayer.SATWSProcess;
    using SATProcessCore.Global;

    public class ProjectSettings
    {
        public int ProjectId { get; set; }
        public String EbookConnectionString { get; set; }
        public CLS_smartEngineBAL SmartEngine { get; set; }
        public CLS_Solicitud_BAL Solicitud_BAL { get; set; }
        public CLS_SolicitudUsuario_BAL ProjectSolicitudUsuario_BAL { get; set; }
        /// <summary>
        /// Same type as ProjectSolicitudUsuario_BAL; the two differ only in the connection they are
        /// built on, central versus project.
        /// </summary>
        public CLS_SolicitudUsuario_BAL CentralSolicitudUsuario_BAL { get; set; }
        public CLS_controlsolicitudBAL ControlSolicitud_BAL { get; set; }
        public CLS_EstatusBAL Estatus_BAL { get; set; }
        public CLS_VerificacionCFDIBAL VerificacionCFDIBAL { get; set; }

        public ProjectSettings()
        {
            EbookConnectionString = CONFIG.SystemConnectionString;
            VerificacionCFDIBAL = new CLS_VerificacionCFDIBAL();
            SmartEngine = new CLS_smartEngineBAL();
            Solicitud_BAL = new CLS_Solicitud_BAL("");
            ProjectSolicitudUsuario_BAL = new CLS_SolicitudUsuario_BAL("");
            CentralSolicitudUsuario_BAL = new CLS_SolicitudUsuario_BAL("");
            ControlSolicitud_BAL = new CLS_controlsolicitudBAL("");
            Estatus_BAL = new CLS_EstatusBAL("");
        }

        public ProjectSettings(int projectId, string pathExecute, string projectConnection,
            string centralConnection)
        {
            ProjectId = projectId;
            EbookConnectionString = projectConnection;

            // Receives both connections and the execution path.
            VerificacionCFDIBAL = new CLS_VerificacionCFDIBAL(projectConnection, centralConnection)
                                  {
                                      ExecutionPath = pathExecute
                                  };

            // Also receives the project Id as text and takes its port from
            // CLS_ServiceSettings.ServicePort.
            SmartEngine = new CLS_smartEngineBAL(projectConnection, centralConnection,
                projectId.ToString())
                          {
                              Port = CLS_ServiceSettings.ServicePort,
                              ExecutionPath = pathExecute
                          };

            // Built on the project connection, with the central connection and execution path set
            // through properties.
            Solicitud_BAL = new CLS_Solicitud_BAL(projectConnection)
                            {
                                ConnectionStringCentral = centralConnection,
                                ExecutionPath = pathExecute
                            };

            ProjectSolicitudUsuario_BAL = new CLS_SolicitudUsuario_BAL(projectConnection);
            CentralSolicitudUsuario_BAL = new CLS_SolicitudUsuario_BAL(centralConnection);
            // Request control goes to the central connection, while statuses use the project
            // connection.
            ControlSolicitud_BAL = new CLS_controlsolicitudBAL(centralConnection);
            Estatus_BAL = new CLS_EstatusBAL(projectConnection);
        }
    }
}
