namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.RequestService {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    public delegate void GetClientSATCompletedEventHandler(object sender, GetClientSATCompletedEventArgs e);
}
