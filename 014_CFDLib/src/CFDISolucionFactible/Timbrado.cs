using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace CFDLib.CFDISolucionFactible
{
    /// <summary>The Solución Factible stamping service at the production address.</summary>
    [WebServiceBinding(Name = "TimbradoSoap11Binding", Namespace = "http://timbrado.ws.cfdi.solucionfactible.com")]
    public class Timbrado : SoapHttpClientProtocol
    {
        public Timbrado()
        {
            this.Url = global::CFDLib.Properties.Settings.Default.CFDLib_CFDISolucionFactible_Timbrado;
        }

        [return: XmlElement("return", IsNullable = true)]
        [SoapDocumentMethod("urn:timbrar", RequestNamespace = "http://timbrado.ws.cfdi.solucionfactible.com", ResponseNamespace = "http://timbrado.ws.cfdi.solucionfactible.com", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public CFDICertificacion timbrar([XmlElement(IsNullable = true)] string usuario, [XmlElement(IsNullable = true)] string password, [XmlElement(DataType = "base64Binary", IsNullable = true)] byte[] cfdi, bool zip, [XmlIgnore] bool zipSpecified)
        {
            return (CFDICertificacion)base.Invoke("timbrar", new object[] { usuario, password, cfdi, zip, zipSpecified })[0];
        }
    }
}
