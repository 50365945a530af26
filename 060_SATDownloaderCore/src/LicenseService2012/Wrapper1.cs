namespace SATDownloaderCore.LicenseService2012 {
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetProjectByCode", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetProjectByCodeRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string SerialKey;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ProjectCode;
        
        public GetProjectByCodeRequest() {
        }
        
        public GetProjectByCodeRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, string SerialKey, string ProjectCode) {
            this.AuthSoapHd = AuthSoapHd;
            this.SerialKey = SerialKey;
            this.ProjectCode = ProjectCode;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetSatelliteSerialKey", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class GetSatelliteSerialKeyRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string ProgramCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string SerialKey;
        
        public GetSatelliteSerialKeyRequest() {
        }
        
        public GetSatelliteSerialKeyRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, string ProgramCode, string SerialKey) {
            this.AuthSoapHd = AuthSoapHd;
            this.ProgramCode = ProgramCode;
            this.SerialKey = SerialKey;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="RegisterSatellite", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class RegisterSatelliteRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public decimal ProjectId;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ProgramCode;
        
        public RegisterSatelliteRequest() {
        }
        
        public RegisterSatelliteRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, decimal ProjectId, string ProgramCode) {
            this.AuthSoapHd = AuthSoapHd;
            this.ProjectId = ProjectId;
            this.ProgramCode = ProgramCode;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="UnregisterSatellite", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class UnregisterSatelliteRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public decimal ProjectId;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ProgramCode;
        
        public UnregisterSatelliteRequest() {
        }
        
        public UnregisterSatelliteRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, decimal ProjectId, string ProgramCode) {
            this.AuthSoapHd = AuthSoapHd;
            this.ProjectId = ProjectId;
            this.ProgramCode = ProgramCode;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="SatelliteSerialIsValidForRegister", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class SatelliteSerialIsValidForRegisterRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string ProgramCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string SerialKey;
        
        public SatelliteSerialIsValidForRegisterRequest() {
        }
        
        public SatelliteSerialIsValidForRegisterRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, string ProgramCode, string SerialKey) {
            this.AuthSoapHd = AuthSoapHd;
            this.ProgramCode = ProgramCode;
            this.SerialKey = SerialKey;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="RegisterSatelliteSerialKey", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class RegisterSatelliteSerialKeyRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int ProjectId;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ProgramCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string SerialKey;
        
        public RegisterSatelliteSerialKeyRequest() {
        }
        
        public RegisterSatelliteSerialKeyRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, int ProjectId, string ProgramCode, string SerialKey) {
            this.AuthSoapHd = AuthSoapHd;
            this.ProjectId = ProjectId;
            this.ProgramCode = ProgramCode;
            this.SerialKey = SerialKey;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CreateTrainingProject", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public partial class CreateTrainingProjectRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int TrainingProjectId;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string SerialKey;
        
        public CreateTrainingProjectRequest() {
        }
        
        public CreateTrainingProjectRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, int TrainingProjectId, string SerialKey) {
            this.AuthSoapHd = AuthSoapHd;
            this.TrainingProjectId = TrainingProjectId;
            this.SerialKey = SerialKey;
        }
    }
}
