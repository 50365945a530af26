using System.Web.Services;
using System.Web.Services.Protocols;

/// <summary>
/// SOAP client of the list-files service: the history of the SAT list files published for
/// download (name, date, link). Its address comes from the setting BlackListsNET_BlackListsCalls.
/// </summary>
[WebServiceBinding(Name = "BlackListsCallsSoap", Namespace = "http://tempuri.org/")]
public class CLS_BlackListsCalls : SoapHttpClientProtocol
{
    public CLS_BlackListsCalls()
    {
        Url = LORVAVEX.MINETRA.Satelites.BlackListsNET.Properties.Settings.Default.BlackListsNET_BlackListsCalls;
    }

    [SoapDocumentMethod("http://tempuri.org/GetCSVDownloadHistory", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/")]
    public System.Data.DataTable GetCSVDownloadHistory() { return (System.Data.DataTable)Invoke("GetCSVDownloadHistory", new object[0])[0]; }
}
