using System;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;

namespace CFDLib.FacturakCFDIService
{
    /// <summary>
    /// The vendor's folio registry: whether a folio may be stamped, and the record of every
    /// stamped CFDI.
    /// </summary>
    [WebServiceBinding(Name = "ServiceSoap", Namespace = "http://tempuri.org/")]
    public class Service : SoapHttpClientProtocol
    {
        private const string Ns = "http://tempuri.org/";

        public Service()
        {
            this.Url = global::CFDLib.Properties.Settings.Default.CFDLib_FacturakCFDIService_Service;
        }

        /// <summary>Empty when the folio may be stamped; otherwise why it may not.</summary>
        [SoapDocumentMethod(Ns + "PuedeTimbrar", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string PuedeTimbrar(string RFC, string Serie, string Folio)
        {
            return (string)this.Invoke("PuedeTimbrar", new object[] { RFC, Serie, Folio })[0];
        }

        [SoapDocumentMethod(Ns + "RegisterCFDI", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool RegisterCFDI(CLS_CFDIInfo CFDI)
        {
            return (bool)this.Invoke("RegisterCFDI", new object[] { CFDI })[0];
        }
    }

    /// <summary>A stamped CFDI as reported to the registry.</summary>
    [Serializable]
    [System.Xml.Serialization.XmlType(Namespace = "http://tempuri.org/")]
    public class CLS_CFDIInfo
    {
        public string UUID { get; set; }
        public string Serie { get; set; }
        public int Folio { get; set; }
        public string TipoComprobante { get; set; }
        public DateTime FechaTimbrado { get; set; }
        public string EmisorRfc { get; set; }
        public string EmisorRazonSocial { get; set; }
        public string ReceptorRfc { get; set; }
        public string ReceptorRazonSocial { get; set; }
        public string ReceptorEmail { get; set; }
        public decimal Subtotal { get; set; }
        public decimal Iva { get; set; }
        public decimal Total { get; set; }
        public string PAC { get; set; }
        public int IdLicencia { get; set; }
        public int IdProyecto { get; set; }
        public string CFDXML { get; set; }
    }
}
