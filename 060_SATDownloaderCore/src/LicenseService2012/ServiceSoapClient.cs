namespace SATDownloaderCore.LicenseService2012 {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    public class ServiceSoapClient : System.ServiceModel.ClientBase<ServiceSoap>, ServiceSoap {
        
    public ServiceSoapClient() {
    }
    
    public ServiceSoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
    
    public ServiceSoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
    
    public ServiceSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
    
    public ServiceSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
    
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        HelloWorldResponse ServiceSoap.HelloWorld(HelloWorldRequest request) {
            return base.Channel.HelloWorld(request);
        }
        
        public string HelloWorld(AuthSoapHd AuthSoapHd) {
            HelloWorldRequest inValue = new HelloWorldRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            HelloWorldResponse retVal = ((ServiceSoap)(this)).HelloWorld(inValue);
            return retVal.HelloWorldResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<HelloWorldResponse> ServiceSoap.HelloWorldAsync(HelloWorldRequest request) {
            return base.Channel.HelloWorldAsync(request);
        }
        
        public System.Threading.Tasks.Task<HelloWorldResponse> HelloWorldAsync(AuthSoapHd AuthSoapHd) {
            HelloWorldRequest inValue = new HelloWorldRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            return ((ServiceSoap)(this)).HelloWorldAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetLicenseOwnerResponse ServiceSoap.GetLicenseOwner(GetLicenseOwnerRequest request) {
            return base.Channel.GetLicenseOwner(request);
        }
        
        public CLS_ClientInfo GetLicenseOwner(AuthSoapHd AuthSoapHd, int LicenseId) {
            GetLicenseOwnerRequest inValue = new GetLicenseOwnerRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.LicenseId = LicenseId;
            GetLicenseOwnerResponse retVal = ((ServiceSoap)(this)).GetLicenseOwner(inValue);
            return retVal.GetLicenseOwnerResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GetLicenseOwnerResponse> ServiceSoap.GetLicenseOwnerAsync(GetLicenseOwnerRequest request) {
            return base.Channel.GetLicenseOwnerAsync(request);
        }
        
        public System.Threading.Tasks.Task<GetLicenseOwnerResponse> GetLicenseOwnerAsync(AuthSoapHd AuthSoapHd, int LicenseId) {
            GetLicenseOwnerRequest inValue = new GetLicenseOwnerRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.LicenseId = LicenseId;
            return ((ServiceSoap)(this)).GetLicenseOwnerAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CreateProjectResponse ServiceSoap.CreateProject(CreateProjectRequest request) {
            return base.Channel.CreateProject(request);
        }
        
        public int CreateProject(AuthSoapHd AuthSoapHd, CLS_ProjectInfo ProjectInfo) {
            CreateProjectRequest inValue = new CreateProjectRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectInfo = ProjectInfo;
            CreateProjectResponse retVal = ((ServiceSoap)(this)).CreateProject(inValue);
            return retVal.CreateProjectResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<CreateProjectResponse> ServiceSoap.CreateProjectAsync(CreateProjectRequest request) {
            return base.Channel.CreateProjectAsync(request);
        }
        
        public System.Threading.Tasks.Task<CreateProjectResponse> CreateProjectAsync(AuthSoapHd AuthSoapHd, CLS_ProjectInfo ProjectInfo) {
            CreateProjectRequest inValue = new CreateProjectRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectInfo = ProjectInfo;
            return ((ServiceSoap)(this)).CreateProjectAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        UpdateProjectVersionResponse ServiceSoap.UpdateProjectVersion(UpdateProjectVersionRequest request) {
            return base.Channel.UpdateProjectVersion(request);
        }
        
        public bool UpdateProjectVersion(AuthSoapHd AuthSoapHd, int ProjectId, string ProductVersion) {
            UpdateProjectVersionRequest inValue = new UpdateProjectVersionRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectId = ProjectId;
            inValue.ProductVersion = ProductVersion;
            UpdateProjectVersionResponse retVal = ((ServiceSoap)(this)).UpdateProjectVersion(inValue);
            return retVal.UpdateProjectVersionResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<UpdateProjectVersionResponse> ServiceSoap.UpdateProjectVersionAsync(UpdateProjectVersionRequest request) {
            return base.Channel.UpdateProjectVersionAsync(request);
        }
        
        public System.Threading.Tasks.Task<UpdateProjectVersionResponse> UpdateProjectVersionAsync(AuthSoapHd AuthSoapHd, int ProjectId, string ProductVersion) {
            UpdateProjectVersionRequest inValue = new UpdateProjectVersionRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectId = ProjectId;
            inValue.ProductVersion = ProductVersion;
            return ((ServiceSoap)(this)).UpdateProjectVersionAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetProjectsResponse ServiceSoap.GetProjects(GetProjectsRequest request) {
            return base.Channel.GetProjects(request);
        }
        
        public CLS_ProjectInfo[] GetProjects(AuthSoapHd AuthSoapHd, string SerialKey) {
            GetProjectsRequest inValue = new GetProjectsRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.SerialKey = SerialKey;
            GetProjectsResponse retVal = ((ServiceSoap)(this)).GetProjects(inValue);
            return retVal.GetProjectsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GetProjectsResponse> ServiceSoap.GetProjectsAsync(GetProjectsRequest request) {
            return base.Channel.GetProjectsAsync(request);
        }
        
        public System.Threading.Tasks.Task<GetProjectsResponse> GetProjectsAsync(AuthSoapHd AuthSoapHd, string SerialKey) {
            GetProjectsRequest inValue = new GetProjectsRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.SerialKey = SerialKey;
            return ((ServiceSoap)(this)).GetProjectsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetLicenseResponse ServiceSoap.GetLicense(GetLicenseRequest request) {
            return base.Channel.GetLicense(request);
        }
        
        public CLS_LicenseInfo GetLicense(AuthSoapHd AuthSoapHd, string SerialKey) {
            GetLicenseRequest inValue = new GetLicenseRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.SerialKey = SerialKey;
            GetLicenseResponse retVal = ((ServiceSoap)(this)).GetLicense(inValue);
            return retVal.GetLicenseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GetLicenseResponse> ServiceSoap.GetLicenseAsync(GetLicenseRequest request) {
            return base.Channel.GetLicenseAsync(request);
        }
        
        public System.Threading.Tasks.Task<GetLicenseResponse> GetLicenseAsync(AuthSoapHd AuthSoapHd, string SerialKey) {
            GetLicenseRequest inValue = new GetLicenseRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.SerialKey = SerialKey;
            return ((ServiceSoap)(this)).GetLicenseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CanCreateNewProjectResponse ServiceSoap.CanCreateNewProject(CanCreateNewProjectRequest request) {
            return base.Channel.CanCreateNewProject(request);
        }
        
        public bool CanCreateNewProject(AuthSoapHd AuthSoapHd, string SerialKey) {
            CanCreateNewProjectRequest inValue = new CanCreateNewProjectRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.SerialKey = SerialKey;
            CanCreateNewProjectResponse retVal = ((ServiceSoap)(this)).CanCreateNewProject(inValue);
            return retVal.CanCreateNewProjectResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<CanCreateNewProjectResponse> ServiceSoap.CanCreateNewProjectAsync(CanCreateNewProjectRequest request) {
            return base.Channel.CanCreateNewProjectAsync(request);
        }
        
        public System.Threading.Tasks.Task<CanCreateNewProjectResponse> CanCreateNewProjectAsync(AuthSoapHd AuthSoapHd, string SerialKey) {
            CanCreateNewProjectRequest inValue = new CanCreateNewProjectRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.SerialKey = SerialKey;
            return ((ServiceSoap)(this)).CanCreateNewProjectAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        VerifyLicenseExpirationResponse ServiceSoap.VerifyLicenseExpiration(VerifyLicenseExpirationRequest request) {
            return base.Channel.VerifyLicenseExpiration(request);
        }
        
        public string VerifyLicenseExpiration(AuthSoapHd AuthSoapHd, string SerialKey) {
            VerifyLicenseExpirationRequest inValue = new VerifyLicenseExpirationRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.SerialKey = SerialKey;
            VerifyLicenseExpirationResponse retVal = ((ServiceSoap)(this)).VerifyLicenseExpiration(inValue);
            return retVal.VerifyLicenseExpirationResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<VerifyLicenseExpirationResponse> ServiceSoap.VerifyLicenseExpirationAsync(VerifyLicenseExpirationRequest request) {
            return base.Channel.VerifyLicenseExpirationAsync(request);
        }
        
        public System.Threading.Tasks.Task<VerifyLicenseExpirationResponse> VerifyLicenseExpirationAsync(AuthSoapHd AuthSoapHd, string SerialKey) {
            VerifyLicenseExpirationRequest inValue = new VerifyLicenseExpirationRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.SerialKey = SerialKey;
            return ((ServiceSoap)(this)).VerifyLicenseExpirationAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SaveSecurityInfoResponse ServiceSoap.SaveSecurityInfo(SaveSecurityInfoRequest request) {
            return base.Channel.SaveSecurityInfo(request);
        }
        
        public bool SaveSecurityInfo(AuthSoapHd AuthSoapHd, int LicenseId, string SecurityCode, string Email, string SecretQuestion, string SecretAnswer) {
            SaveSecurityInfoRequest inValue = new SaveSecurityInfoRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.LicenseId = LicenseId;
            inValue.SecurityCode = SecurityCode;
            inValue.Email = Email;
            inValue.SecretQuestion = SecretQuestion;
            inValue.SecretAnswer = SecretAnswer;
            SaveSecurityInfoResponse retVal = ((ServiceSoap)(this)).SaveSecurityInfo(inValue);
            return retVal.SaveSecurityInfoResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<SaveSecurityInfoResponse> ServiceSoap.SaveSecurityInfoAsync(SaveSecurityInfoRequest request) {
            return base.Channel.SaveSecurityInfoAsync(request);
        }
        
        public System.Threading.Tasks.Task<SaveSecurityInfoResponse> SaveSecurityInfoAsync(AuthSoapHd AuthSoapHd, int LicenseId, string SecurityCode, string Email, string SecretQuestion, string SecretAnswer) {
            SaveSecurityInfoRequest inValue = new SaveSecurityInfoRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.LicenseId = LicenseId;
            inValue.SecurityCode = SecurityCode;
            inValue.Email = Email;
            inValue.SecretQuestion = SecretQuestion;
            inValue.SecretAnswer = SecretAnswer;
            return ((ServiceSoap)(this)).SaveSecurityInfoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        RecoverSecurityCodeResponse ServiceSoap.RecoverSecurityCode(RecoverSecurityCodeRequest request) {
            return base.Channel.RecoverSecurityCode(request);
        }
        
        public bool RecoverSecurityCode(AuthSoapHd AuthSoapHd, int LicenseId) {
            RecoverSecurityCodeRequest inValue = new RecoverSecurityCodeRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.LicenseId = LicenseId;
            RecoverSecurityCodeResponse retVal = ((ServiceSoap)(this)).RecoverSecurityCode(inValue);
            return retVal.RecoverSecurityCodeResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<RecoverSecurityCodeResponse> ServiceSoap.RecoverSecurityCodeAsync(RecoverSecurityCodeRequest request) {
            return base.Channel.RecoverSecurityCodeAsync(request);
        }
        
        public System.Threading.Tasks.Task<RecoverSecurityCodeResponse> RecoverSecurityCodeAsync(AuthSoapHd AuthSoapHd, int LicenseId) {
            RecoverSecurityCodeRequest inValue = new RecoverSecurityCodeRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.LicenseId = LicenseId;
            return ((ServiceSoap)(this)).RecoverSecurityCodeAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetMinetraConnectionInfoResponse ServiceSoap.GetMinetraConnectionInfo(GetMinetraConnectionInfoRequest request) {
            return base.Channel.GetMinetraConnectionInfo(request);
        }
        
        public CLS_ServerInfo GetMinetraConnectionInfo(AuthSoapHd AuthSoapHd) {
            GetMinetraConnectionInfoRequest inValue = new GetMinetraConnectionInfoRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            GetMinetraConnectionInfoResponse retVal = ((ServiceSoap)(this)).GetMinetraConnectionInfo(inValue);
            return retVal.GetMinetraConnectionInfoResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GetMinetraConnectionInfoResponse> ServiceSoap.GetMinetraConnectionInfoAsync(GetMinetraConnectionInfoRequest request) {
            return base.Channel.GetMinetraConnectionInfoAsync(request);
        }
        
        public System.Threading.Tasks.Task<GetMinetraConnectionInfoResponse> GetMinetraConnectionInfoAsync(AuthSoapHd AuthSoapHd) {
            GetMinetraConnectionInfoRequest inValue = new GetMinetraConnectionInfoRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            return ((ServiceSoap)(this)).GetMinetraConnectionInfoAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetDatabaseUseResponse ServiceSoap.GetDatabaseUse(GetDatabaseUseRequest request) {
            return base.Channel.GetDatabaseUse(request);
        }
        
        public int GetDatabaseUse(AuthSoapHd AuthSoapHd, int ProjectId) {
            GetDatabaseUseRequest inValue = new GetDatabaseUseRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectId = ProjectId;
            GetDatabaseUseResponse retVal = ((ServiceSoap)(this)).GetDatabaseUse(inValue);
            return retVal.GetDatabaseUseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GetDatabaseUseResponse> ServiceSoap.GetDatabaseUseAsync(GetDatabaseUseRequest request) {
            return base.Channel.GetDatabaseUseAsync(request);
        }
        
        public System.Threading.Tasks.Task<GetDatabaseUseResponse> GetDatabaseUseAsync(AuthSoapHd AuthSoapHd, int ProjectId) {
            GetDatabaseUseRequest inValue = new GetDatabaseUseRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectId = ProjectId;
            return ((ServiceSoap)(this)).GetDatabaseUseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        DeleteProjectResponse ServiceSoap.DeleteProject(DeleteProjectRequest request) {
            return base.Channel.DeleteProject(request);
        }
        
        public bool DeleteProject(AuthSoapHd AuthSoapHd, int ProjectId) {
            DeleteProjectRequest inValue = new DeleteProjectRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectId = ProjectId;
            DeleteProjectResponse retVal = ((ServiceSoap)(this)).DeleteProject(inValue);
            return retVal.DeleteProjectResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<DeleteProjectResponse> ServiceSoap.DeleteProjectAsync(DeleteProjectRequest request) {
            return base.Channel.DeleteProjectAsync(request);
        }
        
        public System.Threading.Tasks.Task<DeleteProjectResponse> DeleteProjectAsync(AuthSoapHd AuthSoapHd, int ProjectId) {
            DeleteProjectRequest inValue = new DeleteProjectRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectId = ProjectId;
            return ((ServiceSoap)(this)).DeleteProjectAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetProjectResponse ServiceSoap.GetProject(GetProjectRequest request) {
            return base.Channel.GetProject(request);
        }
        
        public CLS_ProjectInfo GetProject(AuthSoapHd AuthSoapHd, int ProjectId) {
            GetProjectRequest inValue = new GetProjectRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectId = ProjectId;
            GetProjectResponse retVal = ((ServiceSoap)(this)).GetProject(inValue);
            return retVal.GetProjectResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GetProjectResponse> ServiceSoap.GetProjectAsync(GetProjectRequest request) {
            return base.Channel.GetProjectAsync(request);
        }
        
        public System.Threading.Tasks.Task<GetProjectResponse> GetProjectAsync(AuthSoapHd AuthSoapHd, int ProjectId) {
            GetProjectRequest inValue = new GetProjectRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectId = ProjectId;
            return ((ServiceSoap)(this)).GetProjectAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetProjectByCodeResponse ServiceSoap.GetProjectByCode(GetProjectByCodeRequest request) {
            return base.Channel.GetProjectByCode(request);
        }
        
        public CLS_ProjectInfo GetProjectByCode(AuthSoapHd AuthSoapHd, string SerialKey, string ProjectCode) {
            GetProjectByCodeRequest inValue = new GetProjectByCodeRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.SerialKey = SerialKey;
            inValue.ProjectCode = ProjectCode;
            GetProjectByCodeResponse retVal = ((ServiceSoap)(this)).GetProjectByCode(inValue);
            return retVal.GetProjectByCodeResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GetProjectByCodeResponse> ServiceSoap.GetProjectByCodeAsync(GetProjectByCodeRequest request) {
            return base.Channel.GetProjectByCodeAsync(request);
        }
        
        public System.Threading.Tasks.Task<GetProjectByCodeResponse> GetProjectByCodeAsync(AuthSoapHd AuthSoapHd, string SerialKey, string ProjectCode) {
            GetProjectByCodeRequest inValue = new GetProjectByCodeRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.SerialKey = SerialKey;
            inValue.ProjectCode = ProjectCode;
            return ((ServiceSoap)(this)).GetProjectByCodeAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        LoadBlacklistResponse ServiceSoap.LoadBlacklist(LoadBlacklistRequest request) {
            return base.Channel.LoadBlacklist(request);
        }
        
        public int LoadBlacklist(AuthSoapHd AuthSoapHd) {
            LoadBlacklistRequest inValue = new LoadBlacklistRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            LoadBlacklistResponse retVal = ((ServiceSoap)(this)).LoadBlacklist(inValue);
            return retVal.LoadBlacklistResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<LoadBlacklistResponse> ServiceSoap.LoadBlacklistAsync(LoadBlacklistRequest request) {
            return base.Channel.LoadBlacklistAsync(request);
        }
        
        public System.Threading.Tasks.Task<LoadBlacklistResponse> LoadBlacklistAsync(AuthSoapHd AuthSoapHd) {
            LoadBlacklistRequest inValue = new LoadBlacklistRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            return ((ServiceSoap)(this)).LoadBlacklistAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        LoadBlacklistIndividualResponse ServiceSoap.LoadBlacklistIndividual(LoadBlacklistIndividualRequest request) {
            return base.Channel.LoadBlacklistIndividual(request);
        }
        
        public int LoadBlacklistIndividual(AuthSoapHd AuthSoapHd) {
            LoadBlacklistIndividualRequest inValue = new LoadBlacklistIndividualRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            LoadBlacklistIndividualResponse retVal = ((ServiceSoap)(this)).LoadBlacklistIndividual(inValue);
            return retVal.LoadBlacklistIndividualResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<LoadBlacklistIndividualResponse> ServiceSoap.LoadBlacklistIndividualAsync(LoadBlacklistIndividualRequest request) {
            return base.Channel.LoadBlacklistIndividualAsync(request);
        }
        
        public System.Threading.Tasks.Task<LoadBlacklistIndividualResponse> LoadBlacklistIndividualAsync(AuthSoapHd AuthSoapHd) {
            LoadBlacklistIndividualRequest inValue = new LoadBlacklistIndividualRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            return ((ServiceSoap)(this)).LoadBlacklistIndividualAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ExistsRFCResponse ServiceSoap.ExistsRFC(ExistsRFCRequest request) {
            return base.Channel.ExistsRFC(request);
        }
        
        public int ExistsRFC(AuthSoapHd AuthSoapHd, string RFC) {
            ExistsRFCRequest inValue = new ExistsRFCRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.RFC = RFC;
            ExistsRFCResponse retVal = ((ServiceSoap)(this)).ExistsRFC(inValue);
            return retVal.ExistsRFCResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ExistsRFCResponse> ServiceSoap.ExistsRFCAsync(ExistsRFCRequest request) {
            return base.Channel.ExistsRFCAsync(request);
        }
        
        public System.Threading.Tasks.Task<ExistsRFCResponse> ExistsRFCAsync(AuthSoapHd AuthSoapHd, string RFC) {
            ExistsRFCRequest inValue = new ExistsRFCRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.RFC = RFC;
            return ((ServiceSoap)(this)).ExistsRFCAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ListasRFCResponse ServiceSoap.ListasRFC(ListasRFCRequest request) {
            return base.Channel.ListasRFC(request);
        }
        
        public string[] ListasRFC(AuthSoapHd AuthSoapHd, string RFC) {
            ListasRFCRequest inValue = new ListasRFCRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.RFC = RFC;
            ListasRFCResponse retVal = ((ServiceSoap)(this)).ListasRFC(inValue);
            return retVal.ListasRFCResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<ListasRFCResponse> ServiceSoap.ListasRFCAsync(ListasRFCRequest request) {
            return base.Channel.ListasRFCAsync(request);
        }
        
        public System.Threading.Tasks.Task<ListasRFCResponse> ListasRFCAsync(AuthSoapHd AuthSoapHd, string RFC) {
            ListasRFCRequest inValue = new ListasRFCRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.RFC = RFC;
            return ((ServiceSoap)(this)).ListasRFCAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CreateDemoLicenseResponse ServiceSoap.CreateDemoLicense(CreateDemoLicenseRequest request) {
            return base.Channel.CreateDemoLicense(request);
        }
        
        public CLS_LicenseInfo CreateDemoLicense(AuthSoapHd AuthSoapHd, CLS_ClientInfo ClientInfo) {
            CreateDemoLicenseRequest inValue = new CreateDemoLicenseRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ClientInfo = ClientInfo;
            CreateDemoLicenseResponse retVal = ((ServiceSoap)(this)).CreateDemoLicense(inValue);
            return retVal.CreateDemoLicenseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<CreateDemoLicenseResponse> ServiceSoap.CreateDemoLicenseAsync(CreateDemoLicenseRequest request) {
            return base.Channel.CreateDemoLicenseAsync(request);
        }
        
        public System.Threading.Tasks.Task<CreateDemoLicenseResponse> CreateDemoLicenseAsync(AuthSoapHd AuthSoapHd, CLS_ClientInfo ClientInfo) {
            CreateDemoLicenseRequest inValue = new CreateDemoLicenseRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ClientInfo = ClientInfo;
            return ((ServiceSoap)(this)).CreateDemoLicenseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetSatelliteSerialKeyResponse ServiceSoap.GetSatelliteSerialKey(GetSatelliteSerialKeyRequest request) {
            return base.Channel.GetSatelliteSerialKey(request);
        }
        
        public CLS_SatelliteSerialKeyInfo GetSatelliteSerialKey(AuthSoapHd AuthSoapHd, string ProgramCode, string SerialKey) {
            GetSatelliteSerialKeyRequest inValue = new GetSatelliteSerialKeyRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProgramCode = ProgramCode;
            inValue.SerialKey = SerialKey;
            GetSatelliteSerialKeyResponse retVal = ((ServiceSoap)(this)).GetSatelliteSerialKey(inValue);
            return retVal.GetSatelliteSerialKeyResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GetSatelliteSerialKeyResponse> ServiceSoap.GetSatelliteSerialKeyAsync(GetSatelliteSerialKeyRequest request) {
            return base.Channel.GetSatelliteSerialKeyAsync(request);
        }
        
        public System.Threading.Tasks.Task<GetSatelliteSerialKeyResponse> GetSatelliteSerialKeyAsync(AuthSoapHd AuthSoapHd, string ProgramCode, string SerialKey) {
            GetSatelliteSerialKeyRequest inValue = new GetSatelliteSerialKeyRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProgramCode = ProgramCode;
            inValue.SerialKey = SerialKey;
            return ((ServiceSoap)(this)).GetSatelliteSerialKeyAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        RegisterSatelliteResponse ServiceSoap.RegisterSatellite(RegisterSatelliteRequest request) {
            return base.Channel.RegisterSatellite(request);
        }
        
        public long RegisterSatellite(AuthSoapHd AuthSoapHd, decimal ProjectId, string ProgramCode) {
            RegisterSatelliteRequest inValue = new RegisterSatelliteRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectId = ProjectId;
            inValue.ProgramCode = ProgramCode;
            RegisterSatelliteResponse retVal = ((ServiceSoap)(this)).RegisterSatellite(inValue);
            return retVal.RegisterSatelliteResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<RegisterSatelliteResponse> ServiceSoap.RegisterSatelliteAsync(RegisterSatelliteRequest request) {
            return base.Channel.RegisterSatelliteAsync(request);
        }
        
        public System.Threading.Tasks.Task<RegisterSatelliteResponse> RegisterSatelliteAsync(AuthSoapHd AuthSoapHd, decimal ProjectId, string ProgramCode) {
            RegisterSatelliteRequest inValue = new RegisterSatelliteRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectId = ProjectId;
            inValue.ProgramCode = ProgramCode;
            return ((ServiceSoap)(this)).RegisterSatelliteAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        UnregisterSatelliteResponse ServiceSoap.UnregisterSatellite(UnregisterSatelliteRequest request) {
            return base.Channel.UnregisterSatellite(request);
        }
        
        public bool UnregisterSatellite(AuthSoapHd AuthSoapHd, decimal ProjectId, string ProgramCode) {
            UnregisterSatelliteRequest inValue = new UnregisterSatelliteRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectId = ProjectId;
            inValue.ProgramCode = ProgramCode;
            UnregisterSatelliteResponse retVal = ((ServiceSoap)(this)).UnregisterSatellite(inValue);
            return retVal.UnregisterSatelliteResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<UnregisterSatelliteResponse> ServiceSoap.UnregisterSatelliteAsync(UnregisterSatelliteRequest request) {
            return base.Channel.UnregisterSatelliteAsync(request);
        }
        
        public System.Threading.Tasks.Task<UnregisterSatelliteResponse> UnregisterSatelliteAsync(AuthSoapHd AuthSoapHd, decimal ProjectId, string ProgramCode) {
            UnregisterSatelliteRequest inValue = new UnregisterSatelliteRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectId = ProjectId;
            inValue.ProgramCode = ProgramCode;
            return ((ServiceSoap)(this)).UnregisterSatelliteAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SatelliteSerialIsValidForRegisterResponse ServiceSoap.SatelliteSerialIsValidForRegister(SatelliteSerialIsValidForRegisterRequest request) {
            return base.Channel.SatelliteSerialIsValidForRegister(request);
        }
        
        public string SatelliteSerialIsValidForRegister(AuthSoapHd AuthSoapHd, string ProgramCode, string SerialKey) {
            SatelliteSerialIsValidForRegisterRequest inValue = new SatelliteSerialIsValidForRegisterRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProgramCode = ProgramCode;
            inValue.SerialKey = SerialKey;
            SatelliteSerialIsValidForRegisterResponse retVal = ((ServiceSoap)(this)).SatelliteSerialIsValidForRegister(inValue);
            return retVal.SatelliteSerialIsValidForRegisterResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<SatelliteSerialIsValidForRegisterResponse> ServiceSoap.SatelliteSerialIsValidForRegisterAsync(SatelliteSerialIsValidForRegisterRequest request) {
            return base.Channel.SatelliteSerialIsValidForRegisterAsync(request);
        }
        
        public System.Threading.Tasks.Task<SatelliteSerialIsValidForRegisterResponse> SatelliteSerialIsValidForRegisterAsync(AuthSoapHd AuthSoapHd, string ProgramCode, string SerialKey) {
            SatelliteSerialIsValidForRegisterRequest inValue = new SatelliteSerialIsValidForRegisterRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProgramCode = ProgramCode;
            inValue.SerialKey = SerialKey;
            return ((ServiceSoap)(this)).SatelliteSerialIsValidForRegisterAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        RegisterSatelliteSerialKeyResponse ServiceSoap.RegisterSatelliteSerialKey(RegisterSatelliteSerialKeyRequest request) {
            return base.Channel.RegisterSatelliteSerialKey(request);
        }
        
        public bool RegisterSatelliteSerialKey(AuthSoapHd AuthSoapHd, int ProjectId, string ProgramCode, string SerialKey) {
            RegisterSatelliteSerialKeyRequest inValue = new RegisterSatelliteSerialKeyRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectId = ProjectId;
            inValue.ProgramCode = ProgramCode;
            inValue.SerialKey = SerialKey;
            RegisterSatelliteSerialKeyResponse retVal = ((ServiceSoap)(this)).RegisterSatelliteSerialKey(inValue);
            return retVal.RegisterSatelliteSerialKeyResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<RegisterSatelliteSerialKeyResponse> ServiceSoap.RegisterSatelliteSerialKeyAsync(RegisterSatelliteSerialKeyRequest request) {
            return base.Channel.RegisterSatelliteSerialKeyAsync(request);
        }
        
        public System.Threading.Tasks.Task<RegisterSatelliteSerialKeyResponse> RegisterSatelliteSerialKeyAsync(AuthSoapHd AuthSoapHd, int ProjectId, string ProgramCode, string SerialKey) {
            RegisterSatelliteSerialKeyRequest inValue = new RegisterSatelliteSerialKeyRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectId = ProjectId;
            inValue.ProgramCode = ProgramCode;
            inValue.SerialKey = SerialKey;
            return ((ServiceSoap)(this)).RegisterSatelliteSerialKeyAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetProjectSerialKeyResponse ServiceSoap.GetProjectSerialKey(GetProjectSerialKeyRequest request) {
            return base.Channel.GetProjectSerialKey(request);
        }
        
        public CLS_SatelliteSerialKeyInfo[] GetProjectSerialKey(AuthSoapHd AuthSoapHd, int ProjectId) {
            GetProjectSerialKeyRequest inValue = new GetProjectSerialKeyRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectId = ProjectId;
            GetProjectSerialKeyResponse retVal = ((ServiceSoap)(this)).GetProjectSerialKey(inValue);
            return retVal.GetProjectSerialKeyResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GetProjectSerialKeyResponse> ServiceSoap.GetProjectSerialKeyAsync(GetProjectSerialKeyRequest request) {
            return base.Channel.GetProjectSerialKeyAsync(request);
        }
        
        public System.Threading.Tasks.Task<GetProjectSerialKeyResponse> GetProjectSerialKeyAsync(AuthSoapHd AuthSoapHd, int ProjectId) {
            GetProjectSerialKeyRequest inValue = new GetProjectSerialKeyRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectId = ProjectId;
            return ((ServiceSoap)(this)).GetProjectSerialKeyAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetTrainingSatellitesResponse ServiceSoap.GetTrainingSatellites(GetTrainingSatellitesRequest request) {
            return base.Channel.GetTrainingSatellites(request);
        }
        
        public CLS_SatelliteInfo[] GetTrainingSatellites(AuthSoapHd AuthSoapHd) {
            GetTrainingSatellitesRequest inValue = new GetTrainingSatellitesRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            GetTrainingSatellitesResponse retVal = ((ServiceSoap)(this)).GetTrainingSatellites(inValue);
            return retVal.GetTrainingSatellitesResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GetTrainingSatellitesResponse> ServiceSoap.GetTrainingSatellitesAsync(GetTrainingSatellitesRequest request) {
            return base.Channel.GetTrainingSatellitesAsync(request);
        }
        
        public System.Threading.Tasks.Task<GetTrainingSatellitesResponse> GetTrainingSatellitesAsync(AuthSoapHd AuthSoapHd) {
            GetTrainingSatellitesRequest inValue = new GetTrainingSatellitesRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            return ((ServiceSoap)(this)).GetTrainingSatellitesAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CreateTrainingProjectResponse ServiceSoap.CreateTrainingProject(CreateTrainingProjectRequest request) {
            return base.Channel.CreateTrainingProject(request);
        }
        
        public int CreateTrainingProject(AuthSoapHd AuthSoapHd, int TrainingProjectId, string SerialKey) {
            CreateTrainingProjectRequest inValue = new CreateTrainingProjectRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.TrainingProjectId = TrainingProjectId;
            inValue.SerialKey = SerialKey;
            CreateTrainingProjectResponse retVal = ((ServiceSoap)(this)).CreateTrainingProject(inValue);
            return retVal.CreateTrainingProjectResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<CreateTrainingProjectResponse> ServiceSoap.CreateTrainingProjectAsync(CreateTrainingProjectRequest request) {
            return base.Channel.CreateTrainingProjectAsync(request);
        }
        
        public System.Threading.Tasks.Task<CreateTrainingProjectResponse> CreateTrainingProjectAsync(AuthSoapHd AuthSoapHd, int TrainingProjectId, string SerialKey) {
            CreateTrainingProjectRequest inValue = new CreateTrainingProjectRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.TrainingProjectId = TrainingProjectId;
            inValue.SerialKey = SerialKey;
            return ((ServiceSoap)(this)).CreateTrainingProjectAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetObtenerVersionResponse ServiceSoap.GetObtenerVersion(GetObtenerVersionRequest request) {
            return base.Channel.GetObtenerVersion(request);
        }
        
        public System.Data.DataTable GetObtenerVersion(AuthSoapHd AuthSoapHd) {
            GetObtenerVersionRequest inValue = new GetObtenerVersionRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            GetObtenerVersionResponse retVal = ((ServiceSoap)(this)).GetObtenerVersion(inValue);
            return retVal.GetObtenerVersionResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GetObtenerVersionResponse> ServiceSoap.GetObtenerVersionAsync(GetObtenerVersionRequest request) {
            return base.Channel.GetObtenerVersionAsync(request);
        }
        
        public System.Threading.Tasks.Task<GetObtenerVersionResponse> GetObtenerVersionAsync(AuthSoapHd AuthSoapHd) {
            GetObtenerVersionRequest inValue = new GetObtenerVersionRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            return ((ServiceSoap)(this)).GetObtenerVersionAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetVersionByLicenseAndProjectResponse ServiceSoap.GetVersionByLicenseAndProject(GetVersionByLicenseAndProjectRequest request) {
            return base.Channel.GetVersionByLicenseAndProject(request);
        }
        
        public System.Data.DataTable GetVersionByLicenseAndProject(AuthSoapHd AuthSoapHd, string License, string Project) {
            GetVersionByLicenseAndProjectRequest inValue = new GetVersionByLicenseAndProjectRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.License = License;
            inValue.Project = Project;
            GetVersionByLicenseAndProjectResponse retVal = ((ServiceSoap)(this)).GetVersionByLicenseAndProject(inValue);
            return retVal.GetVersionByLicenseAndProjectResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GetVersionByLicenseAndProjectResponse> ServiceSoap.GetVersionByLicenseAndProjectAsync(GetVersionByLicenseAndProjectRequest request) {
            return base.Channel.GetVersionByLicenseAndProjectAsync(request);
        }
        
        public System.Threading.Tasks.Task<GetVersionByLicenseAndProjectResponse> GetVersionByLicenseAndProjectAsync(AuthSoapHd AuthSoapHd, string License, string Project) {
            GetVersionByLicenseAndProjectRequest inValue = new GetVersionByLicenseAndProjectRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.License = License;
            inValue.Project = Project;
            return ((ServiceSoap)(this)).GetVersionByLicenseAndProjectAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetObtenerUrlDescargaResponse ServiceSoap.GetObtenerUrlDescarga(GetObtenerUrlDescargaRequest request) {
            return base.Channel.GetObtenerUrlDescarga(request);
        }
        
        public string GetObtenerUrlDescarga(AuthSoapHd AuthSoapHd, string Version_Solicitada) {
            GetObtenerUrlDescargaRequest inValue = new GetObtenerUrlDescargaRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.Version_Solicitada = Version_Solicitada;
            GetObtenerUrlDescargaResponse retVal = ((ServiceSoap)(this)).GetObtenerUrlDescarga(inValue);
            return retVal.GetObtenerUrlDescargaResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GetObtenerUrlDescargaResponse> ServiceSoap.GetObtenerUrlDescargaAsync(GetObtenerUrlDescargaRequest request) {
            return base.Channel.GetObtenerUrlDescargaAsync(request);
        }
        
        public System.Threading.Tasks.Task<GetObtenerUrlDescargaResponse> GetObtenerUrlDescargaAsync(AuthSoapHd AuthSoapHd, string Version_Solicitada) {
            GetObtenerUrlDescargaRequest inValue = new GetObtenerUrlDescargaRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.Version_Solicitada = Version_Solicitada;
            return ((ServiceSoap)(this)).GetObtenerUrlDescargaAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetFoliosLicenseResponse ServiceSoap.GetFoliosLicense(GetFoliosLicenseRequest request) {
            return base.Channel.GetFoliosLicense(request);
        }
        
        public int GetFoliosLicense(AuthSoapHd AuthSoapHd, string License) {
            GetFoliosLicenseRequest inValue = new GetFoliosLicenseRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.License = License;
            GetFoliosLicenseResponse retVal = ((ServiceSoap)(this)).GetFoliosLicense(inValue);
            return retVal.GetFoliosLicenseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GetFoliosLicenseResponse> ServiceSoap.GetFoliosLicenseAsync(GetFoliosLicenseRequest request) {
            return base.Channel.GetFoliosLicenseAsync(request);
        }
        
        public System.Threading.Tasks.Task<GetFoliosLicenseResponse> GetFoliosLicenseAsync(AuthSoapHd AuthSoapHd, string License) {
            GetFoliosLicenseRequest inValue = new GetFoliosLicenseRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.License = License;
            return ((ServiceSoap)(this)).GetFoliosLicenseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SetFoliosLicenseResponse ServiceSoap.SetFoliosLicense(SetFoliosLicenseRequest request) {
            return base.Channel.SetFoliosLicense(request);
        }
        
        public string SetFoliosLicense(AuthSoapHd AuthSoapHd, CLS_FoliosControlInfo Movimiento) {
            SetFoliosLicenseRequest inValue = new SetFoliosLicenseRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.Movimiento = Movimiento;
            SetFoliosLicenseResponse retVal = ((ServiceSoap)(this)).SetFoliosLicense(inValue);
            return retVal.SetFoliosLicenseResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<SetFoliosLicenseResponse> ServiceSoap.SetFoliosLicenseAsync(SetFoliosLicenseRequest request) {
            return base.Channel.SetFoliosLicenseAsync(request);
        }
        
        public System.Threading.Tasks.Task<SetFoliosLicenseResponse> SetFoliosLicenseAsync(AuthSoapHd AuthSoapHd, CLS_FoliosControlInfo Movimiento) {
            SetFoliosLicenseRequest inValue = new SetFoliosLicenseRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.Movimiento = Movimiento;
            return ((ServiceSoap)(this)).SetFoliosLicenseAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetFoliosDescargadosResponse ServiceSoap.GetFoliosDescargados(GetFoliosDescargadosRequest request) {
            return base.Channel.GetFoliosDescargados(request);
        }
        
        public System.Data.DataTable GetFoliosDescargados(AuthSoapHd AuthSoapHd, int IdLicencia, int IdProyecto) {
            GetFoliosDescargadosRequest inValue = new GetFoliosDescargadosRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.IdLicencia = IdLicencia;
            inValue.IdProyecto = IdProyecto;
            GetFoliosDescargadosResponse retVal = ((ServiceSoap)(this)).GetFoliosDescargados(inValue);
            return retVal.GetFoliosDescargadosResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GetFoliosDescargadosResponse> ServiceSoap.GetFoliosDescargadosAsync(GetFoliosDescargadosRequest request) {
            return base.Channel.GetFoliosDescargadosAsync(request);
        }
        
        public System.Threading.Tasks.Task<GetFoliosDescargadosResponse> GetFoliosDescargadosAsync(AuthSoapHd AuthSoapHd, int IdLicencia, int IdProyecto) {
            GetFoliosDescargadosRequest inValue = new GetFoliosDescargadosRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.IdLicencia = IdLicencia;
            inValue.IdProyecto = IdProyecto;
            return ((ServiceSoap)(this)).GetFoliosDescargadosAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SaveInfoCambioCFDI33Response ServiceSoap.SaveInfoCambioCFDI33(SaveInfoCambioCFDI33Request request) {
            return base.Channel.SaveInfoCambioCFDI33(request);
        }
        
        public int SaveInfoCambioCFDI33(AuthSoapHd AuthSoapHd, string paramsString) {
            SaveInfoCambioCFDI33Request inValue = new SaveInfoCambioCFDI33Request();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.paramsString = paramsString;
            SaveInfoCambioCFDI33Response retVal = ((ServiceSoap)(this)).SaveInfoCambioCFDI33(inValue);
            return retVal.SaveInfoCambioCFDI33Result;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<SaveInfoCambioCFDI33Response> ServiceSoap.SaveInfoCambioCFDI33Async(SaveInfoCambioCFDI33Request request) {
            return base.Channel.SaveInfoCambioCFDI33Async(request);
        }
        
        public System.Threading.Tasks.Task<SaveInfoCambioCFDI33Response> SaveInfoCambioCFDI33Async(AuthSoapHd AuthSoapHd, string paramsString) {
            SaveInfoCambioCFDI33Request inValue = new SaveInfoCambioCFDI33Request();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.paramsString = paramsString;
            return ((ServiceSoap)(this)).SaveInfoCambioCFDI33Async(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetTellMeProjectsResponse ServiceSoap.GetTellMeProjects(GetTellMeProjectsRequest request) {
            return base.Channel.GetTellMeProjects(request);
        }
        
        public CLS_ProjectTellMeInfo[] GetTellMeProjects(AuthSoapHd AuthSoapHd, string SerialKey) {
            GetTellMeProjectsRequest inValue = new GetTellMeProjectsRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.SerialKey = SerialKey;
            GetTellMeProjectsResponse retVal = ((ServiceSoap)(this)).GetTellMeProjects(inValue);
            return retVal.GetTellMeProjectsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<GetTellMeProjectsResponse> ServiceSoap.GetTellMeProjectsAsync(GetTellMeProjectsRequest request) {
            return base.Channel.GetTellMeProjectsAsync(request);
        }
        
        public System.Threading.Tasks.Task<GetTellMeProjectsResponse> GetTellMeProjectsAsync(AuthSoapHd AuthSoapHd, string SerialKey) {
            GetTellMeProjectsRequest inValue = new GetTellMeProjectsRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.SerialKey = SerialKey;
            return ((ServiceSoap)(this)).GetTellMeProjectsAsync(inValue);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        RegisterTellMeResponse ServiceSoap.RegisterTellMe(RegisterTellMeRequest request) {
            return base.Channel.RegisterTellMe(request);
        }
        
        public long RegisterTellMe(AuthSoapHd AuthSoapHd, decimal ProjectId, string URL) {
            RegisterTellMeRequest inValue = new RegisterTellMeRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectId = ProjectId;
            inValue.URL = URL;
            RegisterTellMeResponse retVal = ((ServiceSoap)(this)).RegisterTellMe(inValue);
            return retVal.RegisterTellMeResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<RegisterTellMeResponse> ServiceSoap.RegisterTellMeAsync(RegisterTellMeRequest request) {
            return base.Channel.RegisterTellMeAsync(request);
        }
        
        public System.Threading.Tasks.Task<RegisterTellMeResponse> RegisterTellMeAsync(AuthSoapHd AuthSoapHd, decimal ProjectId, string URL) {
            RegisterTellMeRequest inValue = new RegisterTellMeRequest();
            inValue.AuthSoapHd = AuthSoapHd;
            inValue.ProjectId = ProjectId;
            inValue.URL = URL;
            return ((ServiceSoap)(this)).RegisterTellMeAsync(inValue);
        }
    }
}
