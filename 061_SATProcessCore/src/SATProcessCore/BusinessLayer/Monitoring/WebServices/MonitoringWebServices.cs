using System;
using System.Configuration;
using System.Net;

namespace SATProcessCore.BusinessLayer.Monitoring.WebServices
{
    /// <summary>
    /// Availability of the web services the service depends on. Each one is named by the key of
    /// its address in the appSettings of the configuration file (URL_WS_CONSOFT,
    /// URL_WS_AUDITANET).
    /// </summary>
    public class MonitoringWebServices
    {
        /// <summary>
        /// HTTP status code the service's address answers with; 0 when no answer arrives (the
        /// connection is refused, blocked or times out).
        /// </summary>
        public int VerifyServiceStatus(string serviceName)
        {
            string url = ConfigurationManager.AppSettings[serviceName];
            if (string.IsNullOrWhiteSpace(url))
                throw new Exception($"No está configurada la dirección del servicio web: {serviceName}");

            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);
            request.Timeout = 30000;
            try
            {
                using (HttpWebResponse response = (HttpWebResponse)request.GetResponse())
                    return (int)response.StatusCode;
            }
            catch (WebException ex) when (ex.Response is HttpWebResponse response)
            {
                using (response)
                    return (int)response.StatusCode;
            }
            catch (WebException)
            {
                return 0;
            }
        }
    }
}
