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

        /// <summary>
        /// Cancels the issuer's CFDIs, signed with its PFX; returns the SAT's acknowledgement (XML).
        /// </summary>
        [SoapDocumentMethod("", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlElement("cancelCfdiReturn")]
        public string cancelCfdi(string user, string password, string rfcEmisor, string[] uuids, [XmlElement(DataType = "base64Binary")] byte[] pfx, string pfxPassword, bool test)
        {
            return (string)this.Invoke("cancelCfdi", new object[] { user, password, rfcEmisor, uuids, pfx, pfxPassword, test })[0];
        }

        /// <summary>The SAT status of a CFDI.</summary>
        [SoapDocumentMethod("", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlElement("getCfdiStatusReturn")]
        public CfdiStatus getCfdiStatus(string user, string password, string rfcEmisor, string rfcReceptor, string uuid, decimal total, bool test)
        {
            return (CfdiStatus)this.Invoke("getCfdiStatus", new object[] { user, password, rfcEmisor, rfcReceptor, uuid, total, test })[0];
        }
    }

    /// <summary>The SAT status of a CFDI as Edicom's service hands it on.</summary>
    [XmlType(Namespace = "http://tempuri.org/")]
    public class CfdiStatus
    {
        public string status { get; set; }
        public string isCancelable { get; set; }
        public string cancelStatus { get; set; }
    }
}
