using System.Data;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.ValidateRFCNASA
{
    /// <summary>
    /// SOAP client of the RFC validation service: checks lists of RFCs against the SAT's article 69
    /// and 69-B lists and reports the state of the last list download. Its address comes from the
    /// setting BlackListsNETCore_ValidateRFCNASA_ValidacionWebService.
    /// </summary>
    [WebServiceBinding(Name = "ValidacionWebServiceSoap", Namespace = "http://tempuri.org/")]
    public class ValidacionWebService : SoapHttpClientProtocol
    {
        public AuthSoapHd AuthSoapHdValue { get; set; }

        public ValidacionWebService()
        {
            Url = Properties.Settings.Default.BlackListsNETCore_ValidateRFCNASA_ValidacionWebService;
        }

        [SoapHeader("AuthSoapHdValue")]
        [SoapDocumentMethod("http://tempuri.org/ValidateListArticle69_V2", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/")]
        public DataTable ValidateListArticle69_V2(XmlDocument RFCs) { return (DataTable)Invoke("ValidateListArticle69_V2", new object[] { RFCs })[0]; }

        [SoapHeader("AuthSoapHdValue")]
        [SoapDocumentMethod("http://tempuri.org/ValidateListArticle69B_V2", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/")]
        public DataTable ValidateListArticle69B_V2(XmlDocument RFCs) { return (DataTable)Invoke("ValidateListArticle69B_V2", new object[] { RFCs })[0]; }

        [SoapHeader("AuthSoapHdValue")]
        [SoapDocumentMethod("http://tempuri.org/GetHistoryRFCs69", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/")]
        public DataTable GetHistoryRFCs69(XmlDocument RFCs) { return (DataTable)Invoke("GetHistoryRFCs69", new object[] { RFCs })[0]; }

        [SoapHeader("AuthSoapHdValue")]
        [SoapDocumentMethod("http://tempuri.org/GetHistoryRFCs69B", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/")]
        public DataTable GetHistoryRFCs69B(XmlDocument RFCs) { return (DataTable)Invoke("GetHistoryRFCs69B", new object[] { RFCs })[0]; }

        [SoapHeader("AuthSoapHdValue")]
        [SoapDocumentMethod("http://tempuri.org/GetSummaryDownload", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/")]
        public DataTable GetSummaryDownload() { return (DataTable)Invoke("GetSummaryDownload", new object[0])[0]; }

        [SoapHeader("AuthSoapHdValue")]
        [SoapDocumentMethod("http://tempuri.org/GetDownloadSummaryHeader", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/")]
        public DataTable GetDownloadSummaryHeader() { return (DataTable)Invoke("GetDownloadSummaryHeader", new object[0])[0]; }
    }

    /// <summary>The credentials header of the RFC validation service.</summary>
    [System.Xml.Serialization.XmlRoot(Namespace = "http://tempuri.org/", IsNullable = false)]
    public class AuthSoapHd : SoapHeader
    {
        public string UserName { get; set; }
        public string Password { get; set; }
    }
}
