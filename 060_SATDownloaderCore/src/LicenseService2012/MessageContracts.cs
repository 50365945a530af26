// Message contracts of the licence-service proxy that the generated client and contract name;
// written from ServiceSoap and ServiceSoapClient, in the style of the generated ones beside them.
namespace SATDownloaderCore.LicenseService2012 {
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="HelloWorld", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class HelloWorldRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        public HelloWorldRequest() {
        }
        
        public HelloWorldRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd) {
            this.AuthSoapHd = AuthSoapHd;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="HelloWorldResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class HelloWorldResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string HelloWorldResult;
        
        public HelloWorldResponse() {
        }
        
        public HelloWorldResponse(string HelloWorldResult) {
            this.HelloWorldResult = HelloWorldResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetLicenseOwner", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetLicenseOwnerRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int LicenseId;
        
        public GetLicenseOwnerRequest() {
        }
        
        public GetLicenseOwnerRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, int LicenseId) {
            this.AuthSoapHd = AuthSoapHd;
            this.LicenseId = LicenseId;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetLicenseOwnerResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetLicenseOwnerResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public CLS_ClientInfo GetLicenseOwnerResult;
        
        public GetLicenseOwnerResponse() {
        }
        
        public GetLicenseOwnerResponse(CLS_ClientInfo GetLicenseOwnerResult) {
            this.GetLicenseOwnerResult = GetLicenseOwnerResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CreateProject", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class CreateProjectRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public CLS_ProjectInfo ProjectInfo;
        
        public CreateProjectRequest() {
        }
        
        public CreateProjectRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, CLS_ProjectInfo ProjectInfo) {
            this.AuthSoapHd = AuthSoapHd;
            this.ProjectInfo = ProjectInfo;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CreateProjectResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class CreateProjectResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int CreateProjectResult;
        
        public CreateProjectResponse() {
        }
        
        public CreateProjectResponse(int CreateProjectResult) {
            this.CreateProjectResult = CreateProjectResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="UpdateProjectVersionResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class UpdateProjectVersionResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public bool UpdateProjectVersionResult;
        
        public UpdateProjectVersionResponse() {
        }
        
        public UpdateProjectVersionResponse(bool UpdateProjectVersionResult) {
            this.UpdateProjectVersionResult = UpdateProjectVersionResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetProjects", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetProjectsRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string SerialKey;
        
        public GetProjectsRequest() {
        }
        
        public GetProjectsRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, string SerialKey) {
            this.AuthSoapHd = AuthSoapHd;
            this.SerialKey = SerialKey;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetProjectsResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetProjectsResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public CLS_ProjectInfo[] GetProjectsResult;
        
        public GetProjectsResponse() {
        }
        
        public GetProjectsResponse(CLS_ProjectInfo[] GetProjectsResult) {
            this.GetProjectsResult = GetProjectsResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetLicense", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetLicenseRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string SerialKey;
        
        public GetLicenseRequest() {
        }
        
        public GetLicenseRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, string SerialKey) {
            this.AuthSoapHd = AuthSoapHd;
            this.SerialKey = SerialKey;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetLicenseResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetLicenseResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public CLS_LicenseInfo GetLicenseResult;
        
        public GetLicenseResponse() {
        }
        
        public GetLicenseResponse(CLS_LicenseInfo GetLicenseResult) {
            this.GetLicenseResult = GetLicenseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CanCreateNewProject", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class CanCreateNewProjectRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string SerialKey;
        
        public CanCreateNewProjectRequest() {
        }
        
        public CanCreateNewProjectRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, string SerialKey) {
            this.AuthSoapHd = AuthSoapHd;
            this.SerialKey = SerialKey;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CanCreateNewProjectResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class CanCreateNewProjectResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public bool CanCreateNewProjectResult;
        
        public CanCreateNewProjectResponse() {
        }
        
        public CanCreateNewProjectResponse(bool CanCreateNewProjectResult) {
            this.CanCreateNewProjectResult = CanCreateNewProjectResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="VerifyLicenseExpiration", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class VerifyLicenseExpirationRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string SerialKey;
        
        public VerifyLicenseExpirationRequest() {
        }
        
        public VerifyLicenseExpirationRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, string SerialKey) {
            this.AuthSoapHd = AuthSoapHd;
            this.SerialKey = SerialKey;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="VerifyLicenseExpirationResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class VerifyLicenseExpirationResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string VerifyLicenseExpirationResult;
        
        public VerifyLicenseExpirationResponse() {
        }
        
        public VerifyLicenseExpirationResponse(string VerifyLicenseExpirationResult) {
            this.VerifyLicenseExpirationResult = VerifyLicenseExpirationResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="SaveSecurityInfoResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class SaveSecurityInfoResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public bool SaveSecurityInfoResult;
        
        public SaveSecurityInfoResponse() {
        }
        
        public SaveSecurityInfoResponse(bool SaveSecurityInfoResult) {
            this.SaveSecurityInfoResult = SaveSecurityInfoResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="RecoverSecurityCode", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class RecoverSecurityCodeRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int LicenseId;
        
        public RecoverSecurityCodeRequest() {
        }
        
        public RecoverSecurityCodeRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, int LicenseId) {
            this.AuthSoapHd = AuthSoapHd;
            this.LicenseId = LicenseId;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="RecoverSecurityCodeResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class RecoverSecurityCodeResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public bool RecoverSecurityCodeResult;
        
        public RecoverSecurityCodeResponse() {
        }
        
        public RecoverSecurityCodeResponse(bool RecoverSecurityCodeResult) {
            this.RecoverSecurityCodeResult = RecoverSecurityCodeResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetMinetraConnectionInfo", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetMinetraConnectionInfoRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        public GetMinetraConnectionInfoRequest() {
        }
        
        public GetMinetraConnectionInfoRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd) {
            this.AuthSoapHd = AuthSoapHd;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetMinetraConnectionInfoResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetMinetraConnectionInfoResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public CLS_ServerInfo GetMinetraConnectionInfoResult;
        
        public GetMinetraConnectionInfoResponse() {
        }
        
        public GetMinetraConnectionInfoResponse(CLS_ServerInfo GetMinetraConnectionInfoResult) {
            this.GetMinetraConnectionInfoResult = GetMinetraConnectionInfoResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetDatabaseUse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetDatabaseUseRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int ProjectId;
        
        public GetDatabaseUseRequest() {
        }
        
        public GetDatabaseUseRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, int ProjectId) {
            this.AuthSoapHd = AuthSoapHd;
            this.ProjectId = ProjectId;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetDatabaseUseResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetDatabaseUseResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int GetDatabaseUseResult;
        
        public GetDatabaseUseResponse() {
        }
        
        public GetDatabaseUseResponse(int GetDatabaseUseResult) {
            this.GetDatabaseUseResult = GetDatabaseUseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="DeleteProject", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class DeleteProjectRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int ProjectId;
        
        public DeleteProjectRequest() {
        }
        
        public DeleteProjectRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, int ProjectId) {
            this.AuthSoapHd = AuthSoapHd;
            this.ProjectId = ProjectId;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="DeleteProjectResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class DeleteProjectResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public bool DeleteProjectResult;
        
        public DeleteProjectResponse() {
        }
        
        public DeleteProjectResponse(bool DeleteProjectResult) {
            this.DeleteProjectResult = DeleteProjectResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetProject", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetProjectRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int ProjectId;
        
        public GetProjectRequest() {
        }
        
        public GetProjectRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, int ProjectId) {
            this.AuthSoapHd = AuthSoapHd;
            this.ProjectId = ProjectId;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetProjectResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetProjectResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public CLS_ProjectInfo GetProjectResult;
        
        public GetProjectResponse() {
        }
        
        public GetProjectResponse(CLS_ProjectInfo GetProjectResult) {
            this.GetProjectResult = GetProjectResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetProjectByCodeResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetProjectByCodeResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public CLS_ProjectInfo GetProjectByCodeResult;
        
        public GetProjectByCodeResponse() {
        }
        
        public GetProjectByCodeResponse(CLS_ProjectInfo GetProjectByCodeResult) {
            this.GetProjectByCodeResult = GetProjectByCodeResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="LoadBlacklist", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class LoadBlacklistRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        public LoadBlacklistRequest() {
        }
        
        public LoadBlacklistRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd) {
            this.AuthSoapHd = AuthSoapHd;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="LoadBlacklistResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class LoadBlacklistResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int LoadBlacklistResult;
        
        public LoadBlacklistResponse() {
        }
        
        public LoadBlacklistResponse(int LoadBlacklistResult) {
            this.LoadBlacklistResult = LoadBlacklistResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="LoadBlacklistIndividual", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class LoadBlacklistIndividualRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        public LoadBlacklistIndividualRequest() {
        }
        
        public LoadBlacklistIndividualRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd) {
            this.AuthSoapHd = AuthSoapHd;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="LoadBlacklistIndividualResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class LoadBlacklistIndividualResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int LoadBlacklistIndividualResult;
        
        public LoadBlacklistIndividualResponse() {
        }
        
        public LoadBlacklistIndividualResponse(int LoadBlacklistIndividualResult) {
            this.LoadBlacklistIndividualResult = LoadBlacklistIndividualResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ExistsRFC", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class ExistsRFCRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string RFC;
        
        public ExistsRFCRequest() {
        }
        
        public ExistsRFCRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, string RFC) {
            this.AuthSoapHd = AuthSoapHd;
            this.RFC = RFC;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ExistsRFCResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class ExistsRFCResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int ExistsRFCResult;
        
        public ExistsRFCResponse() {
        }
        
        public ExistsRFCResponse(int ExistsRFCResult) {
            this.ExistsRFCResult = ExistsRFCResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ListasRFC", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class ListasRFCRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string RFC;
        
        public ListasRFCRequest() {
        }
        
        public ListasRFCRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, string RFC) {
            this.AuthSoapHd = AuthSoapHd;
            this.RFC = RFC;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ListasRFCResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class ListasRFCResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string[] ListasRFCResult;
        
        public ListasRFCResponse() {
        }
        
        public ListasRFCResponse(string[] ListasRFCResult) {
            this.ListasRFCResult = ListasRFCResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CreateDemoLicense", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class CreateDemoLicenseRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public CLS_ClientInfo ClientInfo;
        
        public CreateDemoLicenseRequest() {
        }
        
        public CreateDemoLicenseRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, CLS_ClientInfo ClientInfo) {
            this.AuthSoapHd = AuthSoapHd;
            this.ClientInfo = ClientInfo;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CreateDemoLicenseResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class CreateDemoLicenseResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public CLS_LicenseInfo CreateDemoLicenseResult;
        
        public CreateDemoLicenseResponse() {
        }
        
        public CreateDemoLicenseResponse(CLS_LicenseInfo CreateDemoLicenseResult) {
            this.CreateDemoLicenseResult = CreateDemoLicenseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetSatelliteSerialKeyResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetSatelliteSerialKeyResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public CLS_SatelliteSerialKeyInfo GetSatelliteSerialKeyResult;
        
        public GetSatelliteSerialKeyResponse() {
        }
        
        public GetSatelliteSerialKeyResponse(CLS_SatelliteSerialKeyInfo GetSatelliteSerialKeyResult) {
            this.GetSatelliteSerialKeyResult = GetSatelliteSerialKeyResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="RegisterSatelliteResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class RegisterSatelliteResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public long RegisterSatelliteResult;
        
        public RegisterSatelliteResponse() {
        }
        
        public RegisterSatelliteResponse(long RegisterSatelliteResult) {
            this.RegisterSatelliteResult = RegisterSatelliteResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="UnregisterSatelliteResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class UnregisterSatelliteResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public bool UnregisterSatelliteResult;
        
        public UnregisterSatelliteResponse() {
        }
        
        public UnregisterSatelliteResponse(bool UnregisterSatelliteResult) {
            this.UnregisterSatelliteResult = UnregisterSatelliteResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="SatelliteSerialIsValidForRegisterResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class SatelliteSerialIsValidForRegisterResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string SatelliteSerialIsValidForRegisterResult;
        
        public SatelliteSerialIsValidForRegisterResponse() {
        }
        
        public SatelliteSerialIsValidForRegisterResponse(string SatelliteSerialIsValidForRegisterResult) {
            this.SatelliteSerialIsValidForRegisterResult = SatelliteSerialIsValidForRegisterResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="RegisterSatelliteSerialKeyResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class RegisterSatelliteSerialKeyResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public bool RegisterSatelliteSerialKeyResult;
        
        public RegisterSatelliteSerialKeyResponse() {
        }
        
        public RegisterSatelliteSerialKeyResponse(bool RegisterSatelliteSerialKeyResult) {
            this.RegisterSatelliteSerialKeyResult = RegisterSatelliteSerialKeyResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetProjectSerialKey", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetProjectSerialKeyRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int ProjectId;
        
        public GetProjectSerialKeyRequest() {
        }
        
        public GetProjectSerialKeyRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, int ProjectId) {
            this.AuthSoapHd = AuthSoapHd;
            this.ProjectId = ProjectId;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetProjectSerialKeyResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetProjectSerialKeyResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public CLS_SatelliteSerialKeyInfo[] GetProjectSerialKeyResult;
        
        public GetProjectSerialKeyResponse() {
        }
        
        public GetProjectSerialKeyResponse(CLS_SatelliteSerialKeyInfo[] GetProjectSerialKeyResult) {
            this.GetProjectSerialKeyResult = GetProjectSerialKeyResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetTrainingSatellites", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetTrainingSatellitesRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        public GetTrainingSatellitesRequest() {
        }
        
        public GetTrainingSatellitesRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd) {
            this.AuthSoapHd = AuthSoapHd;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetTrainingSatellitesResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetTrainingSatellitesResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public CLS_SatelliteInfo[] GetTrainingSatellitesResult;
        
        public GetTrainingSatellitesResponse() {
        }
        
        public GetTrainingSatellitesResponse(CLS_SatelliteInfo[] GetTrainingSatellitesResult) {
            this.GetTrainingSatellitesResult = GetTrainingSatellitesResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CreateTrainingProjectResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class CreateTrainingProjectResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int CreateTrainingProjectResult;
        
        public CreateTrainingProjectResponse() {
        }
        
        public CreateTrainingProjectResponse(int CreateTrainingProjectResult) {
            this.CreateTrainingProjectResult = CreateTrainingProjectResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetObtenerVersion", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetObtenerVersionRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        public GetObtenerVersionRequest() {
        }
        
        public GetObtenerVersionRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd) {
            this.AuthSoapHd = AuthSoapHd;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetObtenerVersionResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetObtenerVersionResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public System.Data.DataTable GetObtenerVersionResult;
        
        public GetObtenerVersionResponse() {
        }
        
        public GetObtenerVersionResponse(System.Data.DataTable GetObtenerVersionResult) {
            this.GetObtenerVersionResult = GetObtenerVersionResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetVersionByLicenseAndProjectResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetVersionByLicenseAndProjectResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public System.Data.DataTable GetVersionByLicenseAndProjectResult;
        
        public GetVersionByLicenseAndProjectResponse() {
        }
        
        public GetVersionByLicenseAndProjectResponse(System.Data.DataTable GetVersionByLicenseAndProjectResult) {
            this.GetVersionByLicenseAndProjectResult = GetVersionByLicenseAndProjectResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetObtenerUrlDescarga", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetObtenerUrlDescargaRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string Version_Solicitada;
        
        public GetObtenerUrlDescargaRequest() {
        }
        
        public GetObtenerUrlDescargaRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, string Version_Solicitada) {
            this.AuthSoapHd = AuthSoapHd;
            this.Version_Solicitada = Version_Solicitada;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetObtenerUrlDescargaResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetObtenerUrlDescargaResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string GetObtenerUrlDescargaResult;
        
        public GetObtenerUrlDescargaResponse() {
        }
        
        public GetObtenerUrlDescargaResponse(string GetObtenerUrlDescargaResult) {
            this.GetObtenerUrlDescargaResult = GetObtenerUrlDescargaResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetFoliosLicense", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetFoliosLicenseRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string License;
        
        public GetFoliosLicenseRequest() {
        }
        
        public GetFoliosLicenseRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, string License) {
            this.AuthSoapHd = AuthSoapHd;
            this.License = License;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetFoliosLicenseResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetFoliosLicenseResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int GetFoliosLicenseResult;
        
        public GetFoliosLicenseResponse() {
        }
        
        public GetFoliosLicenseResponse(int GetFoliosLicenseResult) {
            this.GetFoliosLicenseResult = GetFoliosLicenseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="SetFoliosLicense", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class SetFoliosLicenseRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public CLS_FoliosControlInfo Movimiento;
        
        public SetFoliosLicenseRequest() {
        }
        
        public SetFoliosLicenseRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, CLS_FoliosControlInfo Movimiento) {
            this.AuthSoapHd = AuthSoapHd;
            this.Movimiento = Movimiento;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="SetFoliosLicenseResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class SetFoliosLicenseResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string SetFoliosLicenseResult;
        
        public SetFoliosLicenseResponse() {
        }
        
        public SetFoliosLicenseResponse(string SetFoliosLicenseResult) {
            this.SetFoliosLicenseResult = SetFoliosLicenseResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetFoliosDescargadosResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetFoliosDescargadosResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public System.Data.DataTable GetFoliosDescargadosResult;
        
        public GetFoliosDescargadosResponse() {
        }
        
        public GetFoliosDescargadosResponse(System.Data.DataTable GetFoliosDescargadosResult) {
            this.GetFoliosDescargadosResult = GetFoliosDescargadosResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="SaveInfoCambioCFDI33", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class SaveInfoCambioCFDI33Request {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string paramsString;
        
        public SaveInfoCambioCFDI33Request() {
        }
        
        public SaveInfoCambioCFDI33Request(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, string paramsString) {
            this.AuthSoapHd = AuthSoapHd;
            this.paramsString = paramsString;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="SaveInfoCambioCFDI33Response", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class SaveInfoCambioCFDI33Response {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int SaveInfoCambioCFDI33Result;
        
        public SaveInfoCambioCFDI33Response() {
        }
        
        public SaveInfoCambioCFDI33Response(int SaveInfoCambioCFDI33Result) {
            this.SaveInfoCambioCFDI33Result = SaveInfoCambioCFDI33Result;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetTellMeProjects", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetTellMeProjectsRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string SerialKey;
        
        public GetTellMeProjectsRequest() {
        }
        
        public GetTellMeProjectsRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, string SerialKey) {
            this.AuthSoapHd = AuthSoapHd;
            this.SerialKey = SerialKey;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetTellMeProjectsResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetTellMeProjectsResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public CLS_ProjectTellMeInfo[] GetTellMeProjectsResult;
        
        public GetTellMeProjectsResponse() {
        }
        
        public GetTellMeProjectsResponse(CLS_ProjectTellMeInfo[] GetTellMeProjectsResult) {
            this.GetTellMeProjectsResult = GetTellMeProjectsResult;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="RegisterTellMeResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class RegisterTellMeResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public long RegisterTellMeResult;
        
        public RegisterTellMeResponse() {
        }
        
        public RegisterTellMeResponse(long RegisterTellMeResult) {
            this.RegisterTellMeResult = RegisterTellMeResult;
        }
    }
}
