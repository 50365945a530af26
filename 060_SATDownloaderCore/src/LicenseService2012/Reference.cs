/*
 * Defines the request messages for two SOAP operations, UpdateProjectVersion and SaveSecurityInfo,
 * through System.ServiceModel message contracts. Each class is sent wrapped in an element named
 * after its operation. Its AuthSoapHd field travels as a SOAP header, and its other public fields
 * form the body in the order their Order values give. The classes share no state, and callers fill
 * them either field by field or through the full constructor.
 */
namespace SATDownloaderCore.LicenseService2012 {
    /// <remarks/>
    [global::System.ServiceModel.MessageContractAttribute(WrapperName="UpdateProjectVersion", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class UpdateProjectVersionRequest {
        
        /// <remarks/>
        [global::System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        /// <remarks/>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int ProjectId;
        
        /// <remarks/>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ProductVersion;
        
        /// <summary>
        /// Lets the serializer create an empty instance before filling it from an incoming message;
        /// until set, AuthSoapHd and ProductVersion stay null and ProjectId stays 0.
        /// </summary>
        public UpdateProjectVersionRequest() {
        }
        
        /// <summary>
        /// Parameters share their fields' names, so this. is what reaches the fields; without it
        /// each line would assign a parameter to itself and leave the request at its defaults.
        /// </summary>
        public UpdateProjectVersionRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, int ProjectId, string ProductVersion) {
            this.AuthSoapHd = AuthSoapHd;
            this.ProjectId = ProjectId;
            this.ProductVersion = ProductVersion;
        }
    }
    
    /// <remarks/>
    [global::System.ServiceModel.MessageContractAttribute(WrapperName="SaveSecurityInfo", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class SaveSecurityInfoRequest {
        
        /// <remarks/>
        [global::System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd;
        
        /// <remarks/>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int LicenseId;
        
        /// <remarks/>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string SecurityCode;
        
        /// <remarks/>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string Email;
        
        /// <remarks/>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string SecretQuestion;
        
        /// <remarks/>
        [global::System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public string SecretAnswer;
        
        /// <summary>
        /// Empty instance for the serializer: AuthSoapHd and all four strings start null, LicenseId
        /// starts 0.
        /// </summary>
        public SaveSecurityInfoRequest() {
        }
        
        /// <summary>
        /// Arguments follow the field layout, with the header first and then the body members in
        /// Order 0 through 4; this. again separates each field from its same-named parameter.
        /// </summary>
        public SaveSecurityInfoRequest(SATDownloaderCore.LicenseService2012.AuthSoapHd AuthSoapHd, int LicenseId, string SecurityCode, string Email, string SecretQuestion, string SecretAnswer) {
            this.AuthSoapHd = AuthSoapHd;
            this.LicenseId = LicenseId;
            this.SecurityCode = SecurityCode;
            this.Email = Email;
            this.SecretQuestion = SecretQuestion;
            this.SecretAnswer = SecretAnswer;
        }
    }
}
