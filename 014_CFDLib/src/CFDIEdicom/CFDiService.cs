using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace CFDLib.CFDIEdicom
{
    /// <summary>
    /// Edicom CFDI service. The CFDI travels zipped; the stamped CFDI comes back zipped.
    /// </summary>
    [WebServiceBinding(Name = "CFDiServiceSoapBinding", Namespace = "http://tempuri.org/")]
    public class CFDiService : SoapHttpClientProtocol
    {
        private const string Ns = "http://tempuri.org/";

        public CFDiService()
        {
            this.Url = global::CFDLib.Properties.Settings.Default.CFDLib_CFDIEdicom_CFDiService;
        }

        [SoapDocumentMethod("", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlElement("getCfdiReturn", DataType = "base64Binary")]
        public byte[] getCfdi(string user, string password, [XmlElement(DataType = "base64Binary")] byte[] file)
        {
            return (byte[])this.Invoke("getCfdi", new object[] { user, password, file })[0];
        }

        [SoapDocumentMethod("", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlElement("getCfdiTestReturn", DataType = "base64Binary")]
        public byte[] getCfdiTest(string user, string password, [XmlElement(DataType = "base64Binary")] byte[] file)
        {
            return (byte[])this.Invoke("getCfdiTest", new object[] { user, password, file })[0];
        }

        [SoapDocumentMethod("", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlElement("getCfdiRetencionesReturn", DataType = "base64Binary")]
        public byte[] getCfdiRetenciones(string user, string password, [XmlElement(DataType = "base64Binary")] byte[] file)
        {
            return (byte[])this.Invoke("getCfdiRetenciones", new object[] { user, password, file })[0];
        }

        [SoapDocumentMethod("", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlElement("getCfdiRetencionesTestReturn", DataType = "base64Binary")]
        public byte[] getCfdiRetencionesTest(string user, string password, [XmlElement(DataType = "base64Binary")] byte[] file)
        {
            return (byte[])this.Invoke("getCfdiRetencionesTest", new object[] { user, password, file })[0];
        }
    }
}
