using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace CFDLib.CFDI33FactureHoyPruebas
{
    /// <summary>The FactureHoy answer: the error flag, its message and the stamped XML.</summary>
    [XmlType(Namespace = "http://cfdi.ws2.facturehoy.certus.com/")]
    public class wsResponseBO
    {
        [XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool isError { get; set; }

        [XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string message { get; set; }

        [XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified, DataType = "base64Binary")]
        public byte[] XML { get; set; }
    }

    [WebServiceBinding(Name = "WsEmisionTimbrado33PortBinding", Namespace = "http://cfdi.ws2.facturehoy.certus.com/")]
    public class WsEmisionTimbrado33 : SoapHttpClientProtocol
    {
        private const string Ns = "http://cfdi.ws2.facturehoy.certus.com/";

        public WsEmisionTimbrado33()
        {
            this.Url = global::CFDLib.Properties.Settings.Default.CFDLib_CFDI33FactureHoyPruebas_WsEmisionTimbrado33;
        }

        [SoapDocumentMethod("", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlElement("return", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public wsResponseBO EmitirTimbrar([XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string usuario, [XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] string contrasena, [XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)] int idServicio, [XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified, DataType = "base64Binary")] byte[] xml)
        {
            return (wsResponseBO)this.Invoke("EmitirTimbrar", new object[] { usuario, contrasena, idServicio, xml })[0];
        }
    }
}
