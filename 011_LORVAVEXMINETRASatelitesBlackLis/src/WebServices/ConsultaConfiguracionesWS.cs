using System.Web.Services;
using System.Web.Services.Protocols;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.ValidateSettingsLN
{
    /// <summary>
    /// SOAP client of the list settings service: where the SAT's CSV lists are published and the
    /// layout versions of the list files. Its address comes from the setting
    /// BlackListsNETCore_ValidateSettingsLN_ConsultaConfiguracionesWS.
    /// </summary>
    [WebServiceBinding(Name = "ConsultaConfiguracionesWSSoap", Namespace = "http://tempuri.org/")]
    public class ConsultaConfiguracionesWS : SoapHttpClientProtocol
    {
        public ConsultaConfiguracionesWS()
        {
            Url = Properties.Settings.Default.BlackListsNETCore_ValidateSettingsLN_ConsultaConfiguracionesWS;
        }

        [SoapDocumentMethod("http://tempuri.org/VerificarURLCVS", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/")]
        public string VerificarURLCVS() { return (string)Invoke("VerificarURLCVS", new object[0])[0]; }

        [SoapDocumentMethod("http://tempuri.org/GetStructureVersionFileSatLocal69", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/")]
        public string GetStructureVersionFileSatLocal69() { return (string)Invoke("GetStructureVersionFileSatLocal69", new object[0])[0]; }

        [SoapDocumentMethod("http://tempuri.org/GetStructureVersionFileSatLocal69B", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/")]
        public string GetStructureVersionFileSatLocal69B() { return (string)Invoke("GetStructureVersionFileSatLocal69B", new object[0])[0]; }

        [SoapDocumentMethod("http://tempuri.org/GetStructureLastVersionLayoutBlackList69", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/")]
        public string GetStructureLastVersionLayoutBlackList69() { return (string)Invoke("GetStructureLastVersionLayoutBlackList69", new object[0])[0]; }

        [SoapDocumentMethod("http://tempuri.org/GetStructureLastVersionLayoutBlackList69B", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/")]
        public string GetStructureLastVersionLayoutBlackList69B() { return (string)Invoke("GetStructureLastVersionLayoutBlackList69B", new object[0])[0]; }
    }
}
