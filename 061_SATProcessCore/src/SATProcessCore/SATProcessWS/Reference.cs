namespace SATProcessCore.SATProcessWS {
    using System.Runtime.Serialization;
    using System;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="CLS_AutomaticDownloadParameters_Info", Namespace="http://schemas.datacontract.org/2004/07/SATProcessWSCore.EntityObjects")]
    [System.SerializableAttribute()]
    public partial class CLS_AutomaticDownloadParameters_Info : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {

        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private int IdField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private int LimiteCfdiField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private int LimiteSolicitudField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private int TotalDivisionesField;

        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
        public int Id {
            get {
                return this.IdField;
            }
            set {
                if ((this.IdField.Equals(value) != true)) {
                    this.IdField = value;
                    this.RaisePropertyChanged("Id");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
        public int LimiteCfdi {
            get {
                return this.LimiteCfdiField;
            }
            set {
                if ((this.LimiteCfdiField.Equals(value) != true)) {
                    this.LimiteCfdiField = value;
                    this.RaisePropertyChanged("LimiteCfdi");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
        public int LimiteSolicitud {
            get {
                return this.LimiteSolicitudField;
            }
            set {
                if ((this.LimiteSolicitudField.Equals(value) != true)) {
                    this.LimiteSolicitudField = value;
                    this.RaisePropertyChanged("LimiteSolicitud");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
        public int TotalDivisiones {
            get {
                return this.TotalDivisionesField;
            }
            set {
                if ((this.TotalDivisionesField.Equals(value) != true)) {
                    this.TotalDivisionesField = value;
                    this.RaisePropertyChanged("TotalDivisiones");
                }
            }
        }

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="CLS_ProjectConfiguration_Info", Namespace="http://schemas.datacontract.org/2004/07/SATProcessWSCore.EntityObjects.Projec" +
        "ts")]
    [System.SerializableAttribute()]
    public partial class CLS_ProjectConfiguration_Info : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {

        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private int CentralProjectIdField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ConnectionStringField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string GlobalConnectionStringField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private int IdField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string InstallationPathField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool IsCentralField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string LicenseField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool MonitoredField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private int ProjectIdField;

        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
        public int CentralProjectId {
            get {
                return this.CentralProjectIdField;
            }
            set {
                if ((this.CentralProjectIdField.Equals(value) != true)) {
                    this.CentralProjectIdField = value;
                    this.RaisePropertyChanged("CentralProjectId");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ConnectionString {
            get {
                return this.ConnectionStringField;
            }
            set {
                if ((object.ReferenceEquals(this.ConnectionStringField, value) != true)) {
                    this.ConnectionStringField = value;
                    this.RaisePropertyChanged("ConnectionString");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
        public string GlobalConnectionString {
            get {
                return this.GlobalConnectionStringField;
            }
            set {
                if ((object.ReferenceEquals(this.GlobalConnectionStringField, value) != true)) {
                    this.GlobalConnectionStringField = value;
                    this.RaisePropertyChanged("GlobalConnectionString");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
        public int Id {
            get {
                return this.IdField;
            }
            set {
                if ((this.IdField.Equals(value) != true)) {
                    this.IdField = value;
                    this.RaisePropertyChanged("Id");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
        public string InstallationPath {
            get {
                return this.InstallationPathField;
            }
            set {
                if ((object.ReferenceEquals(this.InstallationPathField, value) != true)) {
                    this.InstallationPathField = value;
                    this.RaisePropertyChanged("InstallationPath");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool IsCentral {
            get {
                return this.IsCentralField;
            }
            set {
                if ((this.IsCentralField.Equals(value) != true)) {
                    this.IsCentralField = value;
                    this.RaisePropertyChanged("IsCentral");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
        public string License {
            get {
                return this.LicenseField;
            }
            set {
                if ((object.ReferenceEquals(this.LicenseField, value) != true)) {
                    this.LicenseField = value;
                    this.RaisePropertyChanged("License");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool Monitored {
            get {
                return this.MonitoredField;
            }
            set {
                if ((this.MonitoredField.Equals(value) != true)) {
                    this.MonitoredField = value;
                    this.RaisePropertyChanged("Monitored");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
        public int ProjectId {
            get {
                return this.ProjectIdField;
            }
            set {
                if ((this.ProjectIdField.Equals(value) != true)) {
                    this.ProjectIdField = value;
                    this.RaisePropertyChanged("ProjectId");
                }
            }
        }

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class SATProcessServiceClient : System.ServiceModel.ClientBase<ISATProcessService>, ISATProcessService {
        
        public SATProcessServiceClient() {
        }
        
        public SATProcessServiceClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public SATProcessServiceClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public SATProcessServiceClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public SATProcessServiceClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public int[] SaveCuadresGlobales(string datos) {
            return base.Channel.SaveCuadresGlobales(datos);
        }
        
        public System.Threading.Tasks.Task<int[]> SaveCuadresGlobalesAsync(string datos) {
            return base.Channel.SaveCuadresGlobalesAsync(datos);
        }
        
        public int SaveSolicitudUsuario(CLS_SolicitudUsuario_Info SolicitudUsuarioInfo) {
            return base.Channel.SaveSolicitudUsuario(SolicitudUsuarioInfo);
        }
        
        public System.Threading.Tasks.Task<int> SaveSolicitudUsuarioAsync(CLS_SolicitudUsuario_Info SolicitudUsuarioInfo) {
            return base.Channel.SaveSolicitudUsuarioAsync(SolicitudUsuarioInfo);
        }
        
        public int SaveDefaultEmail(CLS_DefaultEmails_Info defaultEmailInfo) {
            return base.Channel.SaveDefaultEmail(defaultEmailInfo);
        }
        
        public System.Threading.Tasks.Task<int> SaveDefaultEmailAsync(CLS_DefaultEmails_Info defaultEmailInfo) {
            return base.Channel.SaveDefaultEmailAsync(defaultEmailInfo);
        }
        
        public CLS_DefaultEmails_Info GetDefaultEmailByAlias(string alias) {
            return base.Channel.GetDefaultEmailByAlias(alias);
        }
        
        public System.Threading.Tasks.Task<CLS_DefaultEmails_Info> GetDefaultEmailByAliasAsync(string alias) {
            return base.Channel.GetDefaultEmailByAliasAsync(alias);
        }
        
        public int SaveHistoricalConfiguration(CLS_HistoricalConfiguration_Info verificacionCliente) {
            return base.Channel.SaveHistoricalConfiguration(verificacionCliente);
        }
        
        public System.Threading.Tasks.Task<int> SaveHistoricalConfigurationAsync(CLS_HistoricalConfiguration_Info verificacionCliente) {
            return base.Channel.SaveHistoricalConfigurationAsync(verificacionCliente);
        }
        
        public CLS_HistoricalConfiguration_Info GetHistoricalConfigurationByLicense(string license) {
            return base.Channel.GetHistoricalConfigurationByLicense(license);
        }
        
        public System.Threading.Tasks.Task<CLS_HistoricalConfiguration_Info> GetHistoricalConfigurationByLicenseAsync(string license) {
            return base.Channel.GetHistoricalConfigurationByLicenseAsync(license);
        }
        
        public CLS_HistoricalConfiguration_Info GetHistoricalConfigurationByLicenseAndProjectID(string license, int projectID) {
            return base.Channel.GetHistoricalConfigurationByLicenseAndProjectID(license, projectID);
        }
        
        public System.Threading.Tasks.Task<CLS_HistoricalConfiguration_Info> GetHistoricalConfigurationByLicenseAndProjectIDAsync(string license, int projectID) {
            return base.Channel.GetHistoricalConfigurationByLicenseAndProjectIDAsync(license, projectID);
        }
        
        public CLS_AutomaticDownloadParameters_Info findAutomaticDownloadParameters() {
            return base.Channel.findAutomaticDownloadParameters();
        }
        
        public System.Threading.Tasks.Task<CLS_AutomaticDownloadParameters_Info> findAutomaticDownloadParametersAsync() {
            return base.Channel.findAutomaticDownloadParametersAsync();
        }
        
        public CLS_ProjectConfiguration_Info GetProject(int projectId) {
            return base.Channel.GetProject(projectId);
        }
        
        public System.Threading.Tasks.Task<CLS_ProjectConfiguration_Info> GetProjectAsync(int projectId) {
            return base.Channel.GetProjectAsync(projectId);
        }
        
        public CLS_ProjectConfiguration_Info[] GetProjects(int centralProjectId, bool onlyMonitored) {
            return base.Channel.GetProjects(centralProjectId, onlyMonitored);
        }
        
        public System.Threading.Tasks.Task<CLS_ProjectConfiguration_Info[]> GetProjectsAsync(int centralProjectId, bool onlyMonitored) {
            return base.Channel.GetProjectsAsync(centralProjectId, onlyMonitored);
        }
        
        public int SaveProject(CLS_ProjectConfiguration_Info projectConfig) {
            return base.Channel.SaveProject(projectConfig);
        }
        
        public System.Threading.Tasks.Task<int> SaveProjectAsync(CLS_ProjectConfiguration_Info projectConfig) {
            return base.Channel.SaveProjectAsync(projectConfig);
        }
        
        public bool ChangeProjectMonitoringStatus(int projectId, bool status) {
            return base.Channel.ChangeProjectMonitoringStatus(projectId, status);
        }
        
        public System.Threading.Tasks.Task<bool> ChangeProjectMonitoringStatusAsync(int projectId, bool status) {
            return base.Channel.ChangeProjectMonitoringStatusAsync(projectId, status);
        }
    }
}
