using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;

namespace CFDLib.CFDIKonesh
{
    /// <summary>Konesh stamping service for integrators (test address).</summary>
    [WebServiceBinding(Name = "TimbradorIntegradoresSoapBinding", Namespace = "http://tempuri.org/")]
    public class TimbradorIntegradores : SoapHttpClientProtocol
    {
        public TimbradorIntegradores()
        {
            this.Url = global::CFDLib.Properties.Settings.Default.CFDLib_CFDIKonesh_TimbradorIntegradores;
        }

        /// <summary>Sends the CFDI and returns the stamped CFDI, or the service's error text.</summary>
        [SoapDocumentMethod("", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string get(string xml, string token, string usuario, string password, string cuenta)
        {
            object[] results = this.Invoke("get", new object[] { xml, token, usuario, password, cuenta });
            return (string)results[0];
        }
    }
}
