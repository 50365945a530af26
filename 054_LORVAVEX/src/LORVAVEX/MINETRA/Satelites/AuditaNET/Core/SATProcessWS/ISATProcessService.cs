/*
 * Declares the WCF client contract for the SAT process service: saving summary data and user
 * requests, reading and saving historical configuration, reading automatic download parameters,
 * and reading, saving and monitoring project configurations. Every operation comes as a blocking
 * method paired with a Task-returning Async method that shares its Action and ReplyAction, so both
 * reach the same remote operation. A client proxy or a channel factory built on this interface
 * sends each call as a SOAP message whose Action header is the string in the attribute.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.SATProcessWS {
    
    
    /// <summary>
    /// ConfigurationName is the contract name that the client endpoint in the application
    /// configuration must reference for this interface to be bound.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ServiceModel.ServiceContractAttribute(ConfigurationName="SATProcessWS.ISATProcessService")]
    public interface ISATProcessService {
        
        /// <summary>
        /// The input is a single string and the result an array of ints; the format of the string
        /// and the meaning of the ints are set by the service, not here.
        /// </summary>
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/SaveCuadresGlobales", ReplyAction="http://tempuri.org/ISATProcessService/SaveCuadresGlobalesResponse")]
        int[] SaveCuadresGlobales(string datos);
        
        /// <summary>
        /// The Async form must keep the same Action and ReplyAction as its blocking partner; if
        /// either string diverges, WCF treats it as a separate operation.
        /// </summary>
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/SaveCuadresGlobales", ReplyAction="http://tempuri.org/ISATProcessService/SaveCuadresGlobalesResponse")]
        global::System.Threading.Tasks.Task<int[]> SaveCuadresGlobalesAsync(string datos);
        
        /// <summary>
        /// Sends a CLS_SolicitudUsuario_Info data contract and receives an int chosen by the
        /// service.
        /// </summary>
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/SaveSolicitudUsuario", ReplyAction="http://tempuri.org/ISATProcessService/SaveSolicitudUsuarioResponse")]
        int SaveSolicitudUsuario(CLS_SolicitudUsuario_Info SolicitudUsuarioInfo);
        
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/SaveSolicitudUsuario", ReplyAction="http://tempuri.org/ISATProcessService/SaveSolicitudUsuarioResponse")]
        global::System.Threading.Tasks.Task<int> SaveSolicitudUsuarioAsync(CLS_SolicitudUsuario_Info SolicitudUsuarioInfo);
        
        /// <summary>
        /// The parameter keeps the name verificacionCliente although its type is
        /// CLS_HistoricalConfiguration_Info; in a SOAP contract, parameter names become message
        /// element names, so renaming it can break the call.
        /// </summary>
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/SaveHistoricalConfiguration", ReplyAction="http://tempuri.org/ISATProcessService/SaveHistoricalConfigurationResponse")]
        int SaveHistoricalConfiguration(CLS_HistoricalConfiguration_Info verificacionCliente);
        
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/SaveHistoricalConfiguration", ReplyAction="http://tempuri.org/ISATProcessService/SaveHistoricalConfigurationResponse")]
        global::System.Threading.Tasks.Task<int> SaveHistoricalConfigurationAsync(CLS_HistoricalConfiguration_Info verificacionCliente);
        
        /// <summary>
        /// Lookup by license alone; the overload at the next pair also takes a project ID and has
        /// its own Action, so the two are separate remote operations.
        /// </summary>
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/GetHistoricalConfigurationByLicense", ReplyAction="http://tempuri.org/ISATProcessService/GetHistoricalConfigurationByLicenseResponse")]
        CLS_HistoricalConfiguration_Info GetHistoricalConfigurationByLicense(string license);
        
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/GetHistoricalConfigurationByLicense", ReplyAction="http://tempuri.org/ISATProcessService/GetHistoricalConfigurationByLicenseResponse")]
        global::System.Threading.Tasks.Task<CLS_HistoricalConfiguration_Info> GetHistoricalConfigurationByLicenseAsync(string license);
        
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/GetHistoricalConfigurationByLicenseAndProjectID", ReplyAction="http://tempuri.org/ISATProcessService/GetHistoricalConfigurationByLicenseAndProjectIDResponse")]
        CLS_HistoricalConfiguration_Info GetHistoricalConfigurationByLicenseAndProjectID(string license, int projectID);
        
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/GetHistoricalConfigurationByLicenseAndProjectID", ReplyAction="http://tempuri.org/ISATProcessService/GetHistoricalConfigurationByLicenseAndProjectIDResponse")]
        global::System.Threading.Tasks.Task<CLS_HistoricalConfiguration_Info> GetHistoricalConfigurationByLicenseAndProjectIDAsync(string license, int projectID);
        
        /// <summary>
        /// Takes no arguments; the Action string spells the name with a lowercase first letter, and
        /// it is the Action, not the method name, that the service matches.
        /// </summary>
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/findAutomaticDownloadParameters", ReplyAction="http://tempuri.org/ISATProcessService/findAutomaticDownloadParametersResponse")]
        CLS_AutomaticDownloadParameters_Info findAutomaticDownloadParameters();
        
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/findAutomaticDownloadParameters", ReplyAction="http://tempuri.org/ISATProcessService/findAutomaticDownloadParametersResponse")]
        global::System.Threading.Tasks.Task<CLS_AutomaticDownloadParameters_Info> findAutomaticDownloadParametersAsync();
        
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/GetProject", ReplyAction="http://tempuri.org/ISATProcessService/GetProjectResponse")]
        CLS_ProjectConfiguration_Info GetProject(int projectId);
        
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/GetProject", ReplyAction="http://tempuri.org/ISATProcessService/GetProjectResponse")]
        global::System.Threading.Tasks.Task<CLS_ProjectConfiguration_Info> GetProjectAsync(int projectId);
        
        /// <summary>
        /// Returns an array of project configurations for centralProjectId; onlyMonitored is passed
        /// through for the service to filter on.
        /// </summary>
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/GetProjects", ReplyAction="http://tempuri.org/ISATProcessService/GetProjectsResponse")]
        CLS_ProjectConfiguration_Info[] GetProjects(int centralProjectId, bool onlyMonitored);
        
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/GetProjects", ReplyAction="http://tempuri.org/ISATProcessService/GetProjectsResponse")]
        global::System.Threading.Tasks.Task<CLS_ProjectConfiguration_Info[]> GetProjectsAsync(int centralProjectId, bool onlyMonitored);
        
        /// <summary>
        /// Sends a whole CLS_ProjectConfiguration_Info and receives an int from the service.
        /// </summary>
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/SaveProject", ReplyAction="http://tempuri.org/ISATProcessService/SaveProjectResponse")]
        int SaveProject(CLS_ProjectConfiguration_Info projectConfig);
        
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/SaveProject", ReplyAction="http://tempuri.org/ISATProcessService/SaveProjectResponse")]
        global::System.Threading.Tasks.Task<int> SaveProjectAsync(CLS_ProjectConfiguration_Info projectConfig);
        
        /// <summary>
        /// Passes the project ID and the new status, and returns the bool that the service sends
        /// back.
        /// </summary>
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/ChangeProjectMonitoringStatus", ReplyAction="http://tempuri.org/ISATProcessService/ChangeProjectMonitoringStatusResponse")]
        bool ChangeProjectMonitoringStatus(int projectId, bool status);
        
        [global::System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/ChangeProjectMonitoringStatus", ReplyAction="http://tempuri.org/ISATProcessService/ChangeProjectMonitoringStatusResponse")]
        global::System.Threading.Tasks.Task<bool> ChangeProjectMonitoringStatusAsync(int projectId, bool status);
    }
}
