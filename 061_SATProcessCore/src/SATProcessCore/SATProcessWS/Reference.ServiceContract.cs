namespace SATProcessCore.SATProcessWS {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="ExecutionType", Namespace="http://schemas.datacontract.org/2004/07/SATProcessWSCore.EntityObjects.Historic" +
        "s.Enums")]
    public enum ExecutionType : int {
        
        /// <remarks/>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Monthly = 0,
        
        /// <remarks/>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Bimonthly = 1,
        
        /// <remarks/>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Quarterly = 2,
        
        /// <remarks/>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        ThreeExecutionsPerYear = 3,
        
        /// <remarks/>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Semiannual = 4,
        
        /// <remarks/>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Annual = 5,
    }
    
    /// <summary>
    /// Represents a WCF contract.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="SATProcessWS.ISATProcessService")]
    public interface ISATProcessService {
        
        /// <summary>
        /// Represents the SaveCuadresGlobales operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/SaveCuadresGlobales", ReplyAction="http://tempuri.org/ISATProcessService/SaveCuadresGlobalesResponse")]
        int[] SaveCuadresGlobales(string datos);
        
        /// <summary>
        /// Represents the SaveCuadresGlobales operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/SaveCuadresGlobales", ReplyAction="http://tempuri.org/ISATProcessService/SaveCuadresGlobalesResponse")]
        System.Threading.Tasks.Task<int[]> SaveCuadresGlobalesAsync(string datos);
        
        /// <summary>
        /// Represents the SaveSolicitudUsuario operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/SaveSolicitudUsuario", ReplyAction="http://tempuri.org/ISATProcessService/SaveSolicitudUsuarioResponse")]
        int SaveSolicitudUsuario(CLS_SolicitudUsuario_Info SolicitudUsuarioInfo);
        
        /// <summary>
        /// Represents the SaveSolicitudUsuario operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/SaveSolicitudUsuario", ReplyAction="http://tempuri.org/ISATProcessService/SaveSolicitudUsuarioResponse")]
        System.Threading.Tasks.Task<int> SaveSolicitudUsuarioAsync(CLS_SolicitudUsuario_Info SolicitudUsuarioInfo);
        
        /// <summary>
        /// Represents the SaveDefaultEmail operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/SaveDefaultEmail", ReplyAction="http://tempuri.org/ISATProcessService/SaveDefaultEmailResponse")]
        int SaveDefaultEmail(CLS_DefaultEmails_Info defaultEmailInfo);
        
        /// <summary>
        /// Represents the SaveDefaultEmail operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/SaveDefaultEmail", ReplyAction="http://tempuri.org/ISATProcessService/SaveDefaultEmailResponse")]
        System.Threading.Tasks.Task<int> SaveDefaultEmailAsync(CLS_DefaultEmails_Info defaultEmailInfo);
        
        /// <summary>
        /// Represents the GetDefaultEmailByAlias operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/GetDefaultEmailByAlias", ReplyAction="http://tempuri.org/ISATProcessService/GetDefaultEmailByAliasResponse")]
        CLS_DefaultEmails_Info GetDefaultEmailByAlias(string alias);
        
        /// <summary>
        /// Represents the GetDefaultEmailByAlias operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/GetDefaultEmailByAlias", ReplyAction="http://tempuri.org/ISATProcessService/GetDefaultEmailByAliasResponse")]
        System.Threading.Tasks.Task<CLS_DefaultEmails_Info> GetDefaultEmailByAliasAsync(string alias);
        
        /// <summary>
        /// Represents the SaveHistoricalConfiguration operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/SaveHistoricalConfiguration", ReplyAction="http://tempuri.org/ISATProcessService/SaveHistoricalConfigurationResponse")]
        int SaveHistoricalConfiguration(CLS_HistoricalConfiguration_Info verificacionCliente);
        
        /// <summary>
        /// Represents the SaveHistoricalConfiguration operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/SaveHistoricalConfiguration", ReplyAction="http://tempuri.org/ISATProcessService/SaveHistoricalConfigurationResponse")]
        System.Threading.Tasks.Task<int> SaveHistoricalConfigurationAsync(CLS_HistoricalConfiguration_Info verificacionCliente);
        
        /// <summary>
        /// Represents the GetHistoricalConfigurationByLicense operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/GetHistoricalConfigurationByLicense", ReplyAction="http://tempuri.org/ISATProcessService/GetHistoricalConfigurationByLicenseResponse")]
        CLS_HistoricalConfiguration_Info GetHistoricalConfigurationByLicense(string license);
        
        /// <summary>
        /// Represents the GetHistoricalConfigurationByLicense operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/GetHistoricalConfigurationByLicense", ReplyAction="http://tempuri.org/ISATProcessService/GetHistoricalConfigurationByLicenseResponse")]
        System.Threading.Tasks.Task<CLS_HistoricalConfiguration_Info> GetHistoricalConfigurationByLicenseAsync(string license);
        
        /// <summary>
        /// Represents the GetHistoricalConfigurationByLicenseAndProjectID operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/GetHistoricalConfigurationByLicenseAndProjectI" +
            "D", ReplyAction="http://tempuri.org/ISATProcessService/GetHistoricalConfigurationByLicenseAndProjectI" +
            "DResponse")]
        CLS_HistoricalConfiguration_Info GetHistoricalConfigurationByLicenseAndProjectID(string license, int projectID);
        
        /// <summary>
        /// Represents the GetHistoricalConfigurationByLicenseAndProjectID operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/GetHistoricalConfigurationByLicenseAndProjectI" +
            "D", ReplyAction="http://tempuri.org/ISATProcessService/GetHistoricalConfigurationByLicenseAndProjectI" +
            "DResponse")]
        System.Threading.Tasks.Task<CLS_HistoricalConfiguration_Info> GetHistoricalConfigurationByLicenseAndProjectIDAsync(string license, int projectID);
        
        /// <summary>
        /// Represents the findAutomaticDownloadParameters operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/findAutomaticDownloadParameters", ReplyAction="http://tempuri.org/ISATProcessService/findAutomaticDownloadParametersResponse")]
        CLS_AutomaticDownloadParameters_Info findAutomaticDownloadParameters();
        
        /// <summary>
        /// Represents the findAutomaticDownloadParameters operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/findAutomaticDownloadParameters", ReplyAction="http://tempuri.org/ISATProcessService/findAutomaticDownloadParametersResponse")]
        System.Threading.Tasks.Task<CLS_AutomaticDownloadParameters_Info> findAutomaticDownloadParametersAsync();
        
        /// <summary>
        /// Represents the GetProject operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/GetProject", ReplyAction="http://tempuri.org/ISATProcessService/GetProjectResponse")]
        CLS_ProjectConfiguration_Info GetProject(int projectId);
        
        /// <summary>
        /// Represents the GetProject operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/GetProject", ReplyAction="http://tempuri.org/ISATProcessService/GetProjectResponse")]
        System.Threading.Tasks.Task<CLS_ProjectConfiguration_Info> GetProjectAsync(int projectId);
        
        /// <summary>
        /// Represents the GetProjects operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/GetProjects", ReplyAction="http://tempuri.org/ISATProcessService/GetProjectsResponse")]
        CLS_ProjectConfiguration_Info[] GetProjects(int centralProjectId, bool onlyMonitored);
        
        /// <summary>
        /// Represents the GetProjects operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/GetProjects", ReplyAction="http://tempuri.org/ISATProcessService/GetProjectsResponse")]
        System.Threading.Tasks.Task<CLS_ProjectConfiguration_Info[]> GetProjectsAsync(int centralProjectId, bool onlyMonitored);
        
        /// <summary>
        /// Represents the SaveProject operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/SaveProject", ReplyAction="http://tempuri.org/ISATProcessService/SaveProjectResponse")]
        int SaveProject(CLS_ProjectConfiguration_Info projectConfig);
        
        /// <summary>
        /// Represents the SaveProject operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/SaveProject", ReplyAction="http://tempuri.org/ISATProcessService/SaveProjectResponse")]
        System.Threading.Tasks.Task<int> SaveProjectAsync(CLS_ProjectConfiguration_Info projectConfig);
        
        /// <summary>
        /// Represents the ChangeProjectMonitoringStatus operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/ChangeProjectMonitoringStatus", ReplyAction="http://tempuri.org/ISATProcessService/ChangeProjectMonitoringStatusResponse")]
        bool ChangeProjectMonitoringStatus(int projectId, bool status);
        
        /// <summary>
        /// Represents the ChangeProjectMonitoringStatus operation.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ISATProcessService/ChangeProjectMonitoringStatus", ReplyAction="http://tempuri.org/ISATProcessService/ChangeProjectMonitoringStatusResponse")]
        System.Threading.Tasks.Task<bool> ChangeProjectMonitoringStatusAsync(int projectId, bool status);
    }
}
