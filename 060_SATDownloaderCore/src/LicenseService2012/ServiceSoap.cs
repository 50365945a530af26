namespace SATDownloaderCore.LicenseService2012 {
    using System;
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="LicenseService2012.ServiceSoap")]
    public interface ServiceSoap {
        
        // CODEGEN: Generating message contract since element name HelloWorldResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/HelloWorld", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.HelloWorldResponse HelloWorld(SATDownloaderCore.LicenseService2012.HelloWorldRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/HelloWorld", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.HelloWorldResponse> HelloWorldAsync(SATDownloaderCore.LicenseService2012.HelloWorldRequest request);
        
        // CODEGEN: Generating message contract since element name GetLicenseOwnerResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetLicenseOwner", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.GetLicenseOwnerResponse GetLicenseOwner(SATDownloaderCore.LicenseService2012.GetLicenseOwnerRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetLicenseOwner", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.GetLicenseOwnerResponse> GetLicenseOwnerAsync(SATDownloaderCore.LicenseService2012.GetLicenseOwnerRequest request);
        
        // CODEGEN: Generating message contract since element name CreateProjectResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/CreateProject", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.CreateProjectResponse CreateProject(SATDownloaderCore.LicenseService2012.CreateProjectRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/CreateProject", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.CreateProjectResponse> CreateProjectAsync(SATDownloaderCore.LicenseService2012.CreateProjectRequest request);
        
        // CODEGEN: Generating message contract since element name UpdateProjectVersionResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/UpdateProjectVersion", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.UpdateProjectVersionResponse UpdateProjectVersion(SATDownloaderCore.LicenseService2012.UpdateProjectVersionRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/UpdateProjectVersion", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.UpdateProjectVersionResponse> UpdateProjectVersionAsync(SATDownloaderCore.LicenseService2012.UpdateProjectVersionRequest request);
        
        // CODEGEN: Generating message contract since element name GetProjectsResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetProjects", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.GetProjectsResponse GetProjects(SATDownloaderCore.LicenseService2012.GetProjectsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetProjects", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.GetProjectsResponse> GetProjectsAsync(SATDownloaderCore.LicenseService2012.GetProjectsRequest request);
        
        // CODEGEN: Generating message contract since element name GetLicenseResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetLicense", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.GetLicenseResponse GetLicense(SATDownloaderCore.LicenseService2012.GetLicenseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetLicense", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.GetLicenseResponse> GetLicenseAsync(SATDownloaderCore.LicenseService2012.GetLicenseRequest request);
        
        // CODEGEN: Generating message contract since element name CanCreateNewProjectResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/CanCreateNewProject", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.CanCreateNewProjectResponse CanCreateNewProject(SATDownloaderCore.LicenseService2012.CanCreateNewProjectRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/CanCreateNewProject", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.CanCreateNewProjectResponse> CanCreateNewProjectAsync(SATDownloaderCore.LicenseService2012.CanCreateNewProjectRequest request);
        
        // CODEGEN: Generating message contract since element name VerifyLicenseExpirationResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/VerifyLicenseExpiration", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.VerifyLicenseExpirationResponse VerifyLicenseExpiration(SATDownloaderCore.LicenseService2012.VerifyLicenseExpirationRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/VerifyLicenseExpiration", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.VerifyLicenseExpirationResponse> VerifyLicenseExpirationAsync(SATDownloaderCore.LicenseService2012.VerifyLicenseExpirationRequest request);
        
        // CODEGEN: Generating message contract since element name SaveSecurityInfoResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/SaveSecurityInfo", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.SaveSecurityInfoResponse SaveSecurityInfo(SATDownloaderCore.LicenseService2012.SaveSecurityInfoRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/SaveSecurityInfo", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.SaveSecurityInfoResponse> SaveSecurityInfoAsync(SATDownloaderCore.LicenseService2012.SaveSecurityInfoRequest request);
        
        // CODEGEN: Generating message contract since element name RecoverSecurityCodeResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/RecoverSecurityCode", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.RecoverSecurityCodeResponse RecoverSecurityCode(SATDownloaderCore.LicenseService2012.RecoverSecurityCodeRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/RecoverSecurityCode", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.RecoverSecurityCodeResponse> RecoverSecurityCodeAsync(SATDownloaderCore.LicenseService2012.RecoverSecurityCodeRequest request);
        
        // CODEGEN: Generating message contract since element name GetMinetraConnectionInfoResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetMinetraConnectionInfo", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.GetMinetraConnectionInfoResponse GetMinetraConnectionInfo(SATDownloaderCore.LicenseService2012.GetMinetraConnectionInfoRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetMinetraConnectionInfo", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.GetMinetraConnectionInfoResponse> GetMinetraConnectionInfoAsync(SATDownloaderCore.LicenseService2012.GetMinetraConnectionInfoRequest request);
        
        // CODEGEN: Generating message contract since element name GetDatabaseUseResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetDatabaseUse", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.GetDatabaseUseResponse GetDatabaseUse(SATDownloaderCore.LicenseService2012.GetDatabaseUseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetDatabaseUse", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.GetDatabaseUseResponse> GetDatabaseUseAsync(SATDownloaderCore.LicenseService2012.GetDatabaseUseRequest request);
        
        // CODEGEN: Generating message contract since element name DeleteProjectResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/DeleteProject", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.DeleteProjectResponse DeleteProject(SATDownloaderCore.LicenseService2012.DeleteProjectRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/DeleteProject", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.DeleteProjectResponse> DeleteProjectAsync(SATDownloaderCore.LicenseService2012.DeleteProjectRequest request);
        
        // CODEGEN: Generating message contract since element name GetProjectResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetProject", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.GetProjectResponse GetProject(SATDownloaderCore.LicenseService2012.GetProjectRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetProject", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.GetProjectResponse> GetProjectAsync(SATDownloaderCore.LicenseService2012.GetProjectRequest request);
        
        // CODEGEN: Generating message contract since element name GetProjectByCodeResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetProjectByCode", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.GetProjectByCodeResponse GetProjectByCode(SATDownloaderCore.LicenseService2012.GetProjectByCodeRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetProjectByCode", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.GetProjectByCodeResponse> GetProjectByCodeAsync(SATDownloaderCore.LicenseService2012.GetProjectByCodeRequest request);
        
        // CODEGEN: Generating message contract since element name LoadBlacklistResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/LoadBlacklist", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.LoadBlacklistResponse LoadBlacklist(SATDownloaderCore.LicenseService2012.LoadBlacklistRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/LoadBlacklist", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.LoadBlacklistResponse> LoadBlacklistAsync(SATDownloaderCore.LicenseService2012.LoadBlacklistRequest request);
        
        // CODEGEN: Generating message contract since element name LoadBlacklistIndividualResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/LoadBlacklistIndividual", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.LoadBlacklistIndividualResponse LoadBlacklistIndividual(SATDownloaderCore.LicenseService2012.LoadBlacklistIndividualRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/LoadBlacklistIndividual", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.LoadBlacklistIndividualResponse> LoadBlacklistIndividualAsync(SATDownloaderCore.LicenseService2012.LoadBlacklistIndividualRequest request);
        
        // CODEGEN: Generating message contract since element name ExistsRFCResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ExistsRFC", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.ExistsRFCResponse ExistsRFC(SATDownloaderCore.LicenseService2012.ExistsRFCRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ExistsRFC", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.ExistsRFCResponse> ExistsRFCAsync(SATDownloaderCore.LicenseService2012.ExistsRFCRequest request);
        
        // CODEGEN: Generating message contract since element name ListasRFCResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ListasRFC", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.ListasRFCResponse ListasRFC(SATDownloaderCore.LicenseService2012.ListasRFCRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ListasRFC", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.ListasRFCResponse> ListasRFCAsync(SATDownloaderCore.LicenseService2012.ListasRFCRequest request);
        
        // CODEGEN: Generating message contract since element name CreateDemoLicenseResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/CreateDemoLicense", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.CreateDemoLicenseResponse CreateDemoLicense(SATDownloaderCore.LicenseService2012.CreateDemoLicenseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/CreateDemoLicense", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.CreateDemoLicenseResponse> CreateDemoLicenseAsync(SATDownloaderCore.LicenseService2012.CreateDemoLicenseRequest request);
        
        // CODEGEN: Generating message contract since element name GetSatelliteSerialKeyResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetSatelliteSerialKey", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.GetSatelliteSerialKeyResponse GetSatelliteSerialKey(SATDownloaderCore.LicenseService2012.GetSatelliteSerialKeyRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetSatelliteSerialKey", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.GetSatelliteSerialKeyResponse> GetSatelliteSerialKeyAsync(SATDownloaderCore.LicenseService2012.GetSatelliteSerialKeyRequest request);
        
        // CODEGEN: Generating message contract since element name RegisterSatelliteResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/RegisterSatellite", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.RegisterSatelliteResponse RegisterSatellite(SATDownloaderCore.LicenseService2012.RegisterSatelliteRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/RegisterSatellite", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.RegisterSatelliteResponse> RegisterSatelliteAsync(SATDownloaderCore.LicenseService2012.RegisterSatelliteRequest request);
        
        // CODEGEN: Generating message contract since element name UnregisterSatelliteResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/UnregisterSatellite", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.UnregisterSatelliteResponse UnregisterSatellite(SATDownloaderCore.LicenseService2012.UnregisterSatelliteRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/UnregisterSatellite", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.UnregisterSatelliteResponse> UnregisterSatelliteAsync(SATDownloaderCore.LicenseService2012.UnregisterSatelliteRequest request);
        
        // CODEGEN: Generating message contract since element name SatelliteSerialIsValidForRegisterResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/SatelliteSerialIsValidForRegister", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.SatelliteSerialIsValidForRegisterResponse SatelliteSerialIsValidForRegister(SATDownloaderCore.LicenseService2012.SatelliteSerialIsValidForRegisterRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/SatelliteSerialIsValidForRegister", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.SatelliteSerialIsValidForRegisterResponse> SatelliteSerialIsValidForRegisterAsync(SATDownloaderCore.LicenseService2012.SatelliteSerialIsValidForRegisterRequest request);
        
        // CODEGEN: Generating message contract since element name RegisterSatelliteSerialKeyResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/RegisterSatelliteSerialKey", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.RegisterSatelliteSerialKeyResponse RegisterSatelliteSerialKey(SATDownloaderCore.LicenseService2012.RegisterSatelliteSerialKeyRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/RegisterSatelliteSerialKey", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.RegisterSatelliteSerialKeyResponse> RegisterSatelliteSerialKeyAsync(SATDownloaderCore.LicenseService2012.RegisterSatelliteSerialKeyRequest request);
        
        // CODEGEN: Generating message contract since element name GetProjectSerialKeyResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetProjectSerialKey", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.GetProjectSerialKeyResponse GetProjectSerialKey(SATDownloaderCore.LicenseService2012.GetProjectSerialKeyRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetProjectSerialKey", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.GetProjectSerialKeyResponse> GetProjectSerialKeyAsync(SATDownloaderCore.LicenseService2012.GetProjectSerialKeyRequest request);
        
        // CODEGEN: Generating message contract since element name GetTrainingSatellitesResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetTrainingSatellites", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.GetTrainingSatellitesResponse GetTrainingSatellites(SATDownloaderCore.LicenseService2012.GetTrainingSatellitesRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetTrainingSatellites", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.GetTrainingSatellitesResponse> GetTrainingSatellitesAsync(SATDownloaderCore.LicenseService2012.GetTrainingSatellitesRequest request);
        
        // CODEGEN: Generating message contract since element name CreateTrainingProjectResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/CreateTrainingProject", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.CreateTrainingProjectResponse CreateTrainingProject(SATDownloaderCore.LicenseService2012.CreateTrainingProjectRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/CreateTrainingProject", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.CreateTrainingProjectResponse> CreateTrainingProjectAsync(SATDownloaderCore.LicenseService2012.CreateTrainingProjectRequest request);
        
        // CODEGEN: Generating message contract since element name GetObtenerVersionResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetObtenerVersion", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.GetObtenerVersionResponse GetObtenerVersion(SATDownloaderCore.LicenseService2012.GetObtenerVersionRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetObtenerVersion", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.GetObtenerVersionResponse> GetObtenerVersionAsync(SATDownloaderCore.LicenseService2012.GetObtenerVersionRequest request);
        
        // CODEGEN: Generating message contract since element name GetVersionByLicenseAndProjectResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetVersionByLicenseAndProject", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.GetVersionByLicenseAndProjectResponse GetVersionByLicenseAndProject(SATDownloaderCore.LicenseService2012.GetVersionByLicenseAndProjectRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetVersionByLicenseAndProject", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.GetVersionByLicenseAndProjectResponse> GetVersionByLicenseAndProjectAsync(SATDownloaderCore.LicenseService2012.GetVersionByLicenseAndProjectRequest request);
        
        // CODEGEN: Generating message contract since element name GetObtenerUrlDescargaResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetObtenerUrlDescarga", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.GetObtenerUrlDescargaResponse GetObtenerUrlDescarga(SATDownloaderCore.LicenseService2012.GetObtenerUrlDescargaRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetObtenerUrlDescarga", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.GetObtenerUrlDescargaResponse> GetObtenerUrlDescargaAsync(SATDownloaderCore.LicenseService2012.GetObtenerUrlDescargaRequest request);
        
        // CODEGEN: Generating message contract since element name GetFoliosLicenseResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetFoliosLicense", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.GetFoliosLicenseResponse GetFoliosLicense(SATDownloaderCore.LicenseService2012.GetFoliosLicenseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetFoliosLicense", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.GetFoliosLicenseResponse> GetFoliosLicenseAsync(SATDownloaderCore.LicenseService2012.GetFoliosLicenseRequest request);
        
        // CODEGEN: Generating message contract since element name SetFoliosLicenseResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/SetFoliosLicense", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.SetFoliosLicenseResponse SetFoliosLicense(SATDownloaderCore.LicenseService2012.SetFoliosLicenseRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/SetFoliosLicense", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.SetFoliosLicenseResponse> SetFoliosLicenseAsync(SATDownloaderCore.LicenseService2012.SetFoliosLicenseRequest request);
        
        // CODEGEN: Generating message contract since element name GetFoliosDescargadosResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetFoliosDescargados", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.GetFoliosDescargadosResponse GetFoliosDescargados(SATDownloaderCore.LicenseService2012.GetFoliosDescargadosRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetFoliosDescargados", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.GetFoliosDescargadosResponse> GetFoliosDescargadosAsync(SATDownloaderCore.LicenseService2012.GetFoliosDescargadosRequest request);
        
        // CODEGEN: Generating message contract since element name SaveInfoCambioCFDI33Result from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/SaveInfoCambioCFDI33", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.SaveInfoCambioCFDI33Response SaveInfoCambioCFDI33(SATDownloaderCore.LicenseService2012.SaveInfoCambioCFDI33Request request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/SaveInfoCambioCFDI33", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.SaveInfoCambioCFDI33Response> SaveInfoCambioCFDI33Async(SATDownloaderCore.LicenseService2012.SaveInfoCambioCFDI33Request request);
        
        // CODEGEN: Generating message contract since element name GetTellMeProjectsResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetTellMeProjects", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.GetTellMeProjectsResponse GetTellMeProjects(SATDownloaderCore.LicenseService2012.GetTellMeProjectsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetTellMeProjects", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.GetTellMeProjectsResponse> GetTellMeProjectsAsync(SATDownloaderCore.LicenseService2012.GetTellMeProjectsRequest request);
        
        // CODEGEN: Generating message contract since element name RegisterTellMeResult from namespace http://tempuri.org/ is not marked nillable
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/RegisterTellMe", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SATDownloaderCore.LicenseService2012.RegisterTellMeResponse RegisterTellMe(SATDownloaderCore.LicenseService2012.RegisterTellMeRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/RegisterTellMe", ReplyAction="*")]
        System.Threading.Tasks.Task<SATDownloaderCore.LicenseService2012.RegisterTellMeResponse> RegisterTellMeAsync(SATDownloaderCore.LicenseService2012.RegisterTellMeRequest request);
    }
}
