namespace SATDownloaderCore.LicenseService2012 {
/// <summary>
/// Request structure for GetVersionByLicenseAndProject.
/// </summary>
[System.Diagnostics.DebuggerStepThroughAttribute()]
[System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
[System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
[System.ServiceModel.MessageContractAttribute(WrapperName="GetVersionByLicenseAndProject", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
public class GetVersionByLicenseAndProjectRequest {
    
    [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
    public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
    
    [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
    public string License;
    
    [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
    public string Project;
    
    public GetVersionByLicenseAndProjectRequest() {
    }
    
    public GetVersionByLicenseAndProjectRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, string License, string Project) {
        this.AuthSoapHd = AuthSoapHd;
        this.License = License;
        this.Project = Project;
    }
}

/// <summary>
/// Request structure for GetFoliosDescargados.
/// </summary>
[System.Diagnostics.DebuggerStepThroughAttribute()]
[System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
[System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
[System.ServiceModel.MessageContractAttribute(WrapperName="GetFoliosDescargados", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
public class GetFoliosDescargadosRequest {
    
    [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
    public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
    
    [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
    public int IdLicencia;
    
    [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
    public int IdProyecto;
    
    public GetFoliosDescargadosRequest() {
    }
    
    public GetFoliosDescargadosRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, int IdLicencia, int IdProyecto) {
        this.AuthSoapHd = AuthSoapHd;
        this.IdLicencia = IdLicencia;
        this.IdProyecto = IdProyecto;
    }
}

/// <summary>
/// Request structure for RegisterTellMe.
/// </summary>
[System.Diagnostics.DebuggerStepThroughAttribute()]
[System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
[System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
[System.ServiceModel.MessageContractAttribute(WrapperName="RegisterTellMe", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
public class RegisterTellMeRequest {
    
    [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
    public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
    
    [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
    public decimal ProjectId;
    
    [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
    public string URL;
    
    public RegisterTellMeRequest() {
    }
    
    public RegisterTellMeRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, decimal ProjectId, string URL) {
        this.AuthSoapHd = AuthSoapHd;
        this.ProjectId = ProjectId;
        this.URL = URL;
    }
}
}
