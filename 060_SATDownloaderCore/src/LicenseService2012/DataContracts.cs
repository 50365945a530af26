// Data types of the licence-service proxy (the SOAP header and the contracts the client passes and returns);
// their members follow the copies of the same service in the VB parts (021 MinetraLicenseService, MinetraMxLicenseService).
namespace SATDownloaderCore.LicenseService2012 {
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class AuthSoapHd {
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public string UserName { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string Password { get; set; }
        
        [System.Xml.Serialization.XmlAnyAttributeAttribute()]
        public System.Xml.XmlAttribute[] AnyAttr { get; set; }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class CLS_ClientInfo {
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public int Id { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string Code { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public string Name { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public string Address { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public string Email { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public string Password { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public string Comments { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=7)]
        public System.DateTime CreationDate { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=8)]
        public int ParentId { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=9)]
        public eClientType ClientType { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=10)]
        public string PhoneNumber { get; set; }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class CLS_LicenseInfo {
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public int Id { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string SerialKey { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public int ClientId { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public System.DateTime CreationDate { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public System.DateTime ExpirationDate { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public int MaximumProjects { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public int MaximumUsers { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=7)]
        public eStatus Status { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=8)]
        public System.DateTime VerificationDate { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=9)]
        public eType LicenseType { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=10)]
        public string LicenseKey { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=11)]
        public bool HasNeverBeenUsed { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=12)]
        public string SecurityCode { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=13)]
        public string Email { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=14)]
        public string SecretQuestion { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=15)]
        public string SecretAnswer { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=16)]
        public bool IsLibrary { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=17)]
        public string LibraryName { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=18)]
        public string Comment { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=19)]
        public bool IsMaster { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=20)]
        public eClientType ClientType { get; set; }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class CLS_ProjectInfo {
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public int Id { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public int ClientId { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public string PasswordServer { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public string EstuderServer { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public string EbookServer { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public string PasswordDatabase { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public string EstuderDatabsase { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=7)]
        public string EbookDatabase { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=8)]
        public string PasswordUser { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=9)]
        public string EstuderUser { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=10)]
        public string EbookUser { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=11)]
        public string PasswordPassword { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=12)]
        public string EstuderPassword { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=13)]
        public string EbookPassword { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=14)]
        public string ConfigurationName { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=15)]
        public System.DateTime CreationDate { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=16)]
        public int LicenseId { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=17)]
        public string Comment { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=18)]
        public string ProjectCode { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=19)]
        public int LibraryCategory { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=20)]
        public decimal LibraryPrice { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=21)]
        public string LibraryName { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=22)]
        public string ProductVersion { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=23)]
        public string LicenseObjectId { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=24)]
        public string SerialKey { get; set; }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class CLS_ProjectTellMeInfo {
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public int Id { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string ConfigurationName { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public string Url { get; set; }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class CLS_SatelliteInfo {
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public string ProgramCode { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string Description { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public System.DateTime CreationDate { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public bool IsActive { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public string UrlTrainingVideo { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public int TrainingProject { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public string TrainingProjectVersion { get; set; }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class CLS_SatelliteSerialKeyInfo {
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public string ProgramCode { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string SerialKey { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public System.DateTime CreationDate { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public bool IsActive { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public System.DateTime ExpirationDate { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public string SaleCode { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public double SaleQuantity { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=7)]
        public bool IsDelivered { get; set; }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class CLS_FoliosControlInfo {
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public int id { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public float IdLicencia { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public float IdProducto { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public float Cargo { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public float Credito { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public string Referencia { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public string Origen { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=7)]
        public string UsrMovimiento { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=8)]
        public float OrderId { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=9)]
        public string DescLicencia { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=10)]
        public string DescProducto { get; set; }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class CLS_ServerInfo {
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public string Server { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string UserName { get; set; }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public string Password { get; set; }
    }
}
