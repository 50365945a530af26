using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using ConnectorSATCore.EntityObjects.Interfaces;
using ConnectorSATCore.EntityObjects.SATWSProcess;
using ConnectorSATCore.Requester;
using Enumeradores = ConnectorSATCore.EntityObjects.Enumeradores;

namespace ConnectorSATCore.BusinessLayer
{
    /// <summary>
    /// Client of the SAT bulk-download web service: authenticates with the e.firma (.pfx), sends a
    /// request, verifies it and downloads its packages. Each call authenticates first; the token
    /// goes in the WRAP Authorization header and every request element carries an enveloped
    /// XML signature made with the same certificate. The endpoints are the SAT's unless the config
    /// file given to the constructor names others for the contracts IAutenticacion,
    /// ISolicitaDescargaService, IVerificaSolicitudDescargaService and
    /// IDescargaMasivaTercerosService.
    /// </summary>
    public class CLS_SATWS_Peticiones
    {
        public enum Estado_Comprobante
        {
            Todos,
            Vigente,
            Cancelado
        }

        public enum Complemento
        {
            Ninguno,
            Todos,
            Nomina11,
            Nomina12
        }

        private const string AutenticacionUrl = "https://cfdidescargamasivasolicitud.clouda.sat.gob.mx/Autenticacion/Autenticacion.svc";
        private const string SolicitaDescargaUrl = "https://cfdidescargamasivasolicitud.clouda.sat.gob.mx/SolicitaDescargaService.svc";
        private const string VerificaSolicitudUrl = "https://cfdidescargamasivasolicitud.clouda.sat.gob.mx/VerificaSolicitudDescargaService.svc";
        private const string DescargaMasivaUrl = "https://cfdidescargamasiva.clouda.sat.gob.mx/DescargaMasivaService.svc";

        private const string NsSoap = "http://schemas.xmlsoap.org/soap/envelope/";
        private const string NsDes = "http://DescargaMasivaTerceros.sat.gob.mx";
        private const string NsAut = "http://DescargaMasivaTerceros.gob.mx";
        private const string NsWsse = "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd";
        private const string NsWsu = "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-utility-1.0.xsd";
        private const string X509TokenType = "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-x509-token-profile-1.0#X509v3";

        private readonly string _pfxFullName;
        private readonly string _pfxPassword;
        private readonly string _configFileName;

        /// <summary>
        /// Raised with the error text whenever a call to the service fails.
        /// </summary>
        public event EventHandler<string> OnRequestError;

        public CLS_SATWS_Peticiones(ICertificate certificate, string configFileName = "")
            : this(certificate.FullName, certificate.Password, configFileName)
        {
        }

        public CLS_SATWS_Peticiones(string fullNamePfx, string passwordPfx, string configFileName)
        {
            _pfxFullName = fullNamePfx;
            _pfxPassword = passwordPfx;
            _configFileName = configFileName;
        }

        #region - Send -

        /// <summary>
        /// Sends the request and writes the SAT's IdSolicitud, CodEstatus and Mensaje onto it.
        /// Returns an empty string when the SAT accepted it (5000) and the message otherwise.
        /// </summary>
        public string SendRequestWSSAT(ISolicitud solicitud, TipoDescargaMasivaTerceros tipo, Enumeradores.Estado_Comprobante estadoComprobante = Enumeradores.Estado_Comprobante.Todos, Enumeradores.Complemento complemento = Enumeradores.Complemento.Ninguno)
        {
            string estado = estadoComprobante == Enumeradores.Estado_Comprobante.Vigente ? "Vigente" : estadoComprobante == Enumeradores.Estado_Comprobante.Cancelado ? "Cancelado" : null;
            return Send(solicitud, tipo, estado, GetComplemento(complemento.ToString()), null);
        }

        /// <summary>
        /// Same as SendRequestWSSAT; a folio (UUID) asks for that one CFDI.
        /// </summary>
        public string SendRequestWSSATNew(ISolicitud solicitud, TipoDescargaMasivaTerceros tipo, Estado_Comprobante estadoComprobante, Complemento complemento, string folio)
        {
            string estado = estadoComprobante == Estado_Comprobante.Todos ? null : estadoComprobante.ToString();
            return Send(solicitud, tipo, estado, GetComplemento(complemento.ToString()), folio);
        }

        private static string GetComplemento(string complemento)
        {
            return complemento == "Nomina11" || complemento == "Nomina12" ? complemento.ToLower() : null;
        }

        private string Send(ISolicitud solicitud, TipoDescargaMasivaTerceros tipo, string estadoComprobante, string complemento, string folio)
        {
            try
            {
                var certificate = LoadCertificate();
                string token = Authenticate(certificate);

                var attributes = new List<KeyValuePair<string, string>>();
                if (string.IsNullOrWhiteSpace(folio))
                {
                    attributes.Add(Pair("FechaInicial", solicitud.FechaInicial.ToString("yyyy-MM-ddTHH:mm:ss")));
                    attributes.Add(Pair("FechaFinal", solicitud.FechaFinal.ToString("yyyy-MM-ddTHH:mm:ss")));
                    if (!string.IsNullOrWhiteSpace(solicitud.RFCEmisor))
                        attributes.Add(Pair("RfcEmisor", solicitud.RFCEmisor));
                    if (!string.IsNullOrWhiteSpace(solicitud.RFCReceptor))
                        attributes.Add(Pair("RfcReceptor", solicitud.RFCReceptor));
                    attributes.Add(Pair("TipoSolicitud", tipo.ToString()));
                    if (estadoComprobante != null)
                        attributes.Add(Pair("EstadoComprobante", estadoComprobante));
                    if (complemento != null)
                        attributes.Add(Pair("Complemento", complemento));
                }
                else
                {
                    attributes.Add(Pair("Folio", folio));
                }
                attributes.Add(Pair("RfcSolicitante", solicitud.RFCSolicitante));

                XDocument response = Call(GetUrl("ISolicitaDescargaService", SolicitaDescargaUrl),
                    "http://DescargaMasivaTerceros.sat.gob.mx/ISolicitaDescargaService/SolicitaDescarga",
                    BuildSignedRequest("SolicitaDescarga", "solicitud", attributes, certificate), token);

                XElement result = response.Descendants().FirstOrDefault(x => x.Name.LocalName == "SolicitaDescargaResult")
                    ?? throw new Exception("La respuesta del SAT no contiene SolicitaDescargaResult.");
                solicitud.TipoSolicitud = tipo.ToString();
                solicitud.FechaSolicitud = DateTime.Now;
                solicitud.IdSolicitud = (string)result.Attribute("IdSolicitud");
                solicitud.CodEstatus = (string)result.Attribute("CodEstatus");
                solicitud.Mensaje = (string)result.Attribute("Mensaje");
                return solicitud.CodEstatus == "5000" ? string.Empty : string.Format("{0} - {1}", solicitud.CodEstatus, solicitud.Mensaje);
            }
            catch (Exception ex)
            {
                RaiseError("SendRequestWSSAT: " + ex.Message);
                return ex.Message;
            }
        }

        #endregion - Send -

        #region - Verify -

        /// <summary>
        /// Asks for the state of a sent request. The type, state and complement of the request are
        /// not part of the question; the SAT answers by IdSolicitud. Returns null when the call
        /// fails.
        /// </summary>
        public IVerificacion VerifyRequestWSSATNew(ISolicitud solicitud, TipoDescargaMasivaTerceros tipo, Enumeradores.Estado_Comprobante estadoComprobante, Enumeradores.Complemento complemento)
        {
            try
            {
                var certificate = LoadCertificate();
                string token = Authenticate(certificate);
                var attributes = new List<KeyValuePair<string, string>>
                {
                    Pair("IdSolicitud", solicitud.IdSolicitud),
                    Pair("RfcSolicitante", solicitud.RFCSolicitante)
                };
                XDocument response = Call(GetUrl("IVerificaSolicitudDescargaService", VerificaSolicitudUrl),
                    "http://DescargaMasivaTerceros.sat.gob.mx/IVerificaSolicitudDescargaService/VerificaSolicitudDescarga",
                    BuildSignedRequest("VerificaSolicitudDescarga", "solicitud", attributes, certificate), token);

                XElement result = response.Descendants().FirstOrDefault(x => x.Name.LocalName == "VerificaSolicitudDescargaResult")
                    ?? throw new Exception("La respuesta del SAT no contiene VerificaSolicitudDescargaResult.");
                int.TryParse((string)result.Attribute("NumeroCFDIs"), out int numeroCfdis);
                return new CLS_VerificacionInfo
                {
                    IdSolicitud = solicitud.IdSolicitud,
                    CodEstatus = (string)result.Attribute("CodEstatus"),
                    EstadoSolicitud = (string)result.Attribute("EstadoSolicitud"),
                    CodigoEstadoSolicitud = (string)result.Attribute("CodigoEstadoSolicitud"),
                    NumeroCFDIs = numeroCfdis,
                    Mensaje = (string)result.Attribute("Mensaje"),
                    Paquetes = result.Elements().Where(x => x.Name.LocalName == "IdsPaquetes")
                        .Select(x => (IPaquete)new CLS_PaqueteInfo { IdPaquete = x.Value.Trim() }).ToList()
                };
            }
            catch (Exception ex)
            {
                RaiseError("VerifyRequestWSSAT: " + ex.Message);
                return null;
            }
        }

        #endregion - Verify -

        #region - Download -

        /// <summary>
        /// Downloads one package into rootPath as "&lt;IdPaquete&gt;.zip". A failure, or a package the
        /// SAT sent no content for, is written to errMsg; the result carries the SAT's code and
        /// message.
        /// </summary>
        public IDescarga DownloadFromSWSATOneByOne(ISolicitud solicitud, string rootPath, ref string errMsg, IPaquete paquete)
        {
            return Download(solicitud, rootPath, ref errMsg, paquete, true);
        }

        /// <summary>
        /// Same download; a package the SAT sent no content for gives null and no error.
        /// </summary>
        public IDescarga DownloadFromSWSATOneByOneNew(ISolicitud solicitud, string rootPath, ref string errMsg, IPaquete paquete)
        {
            return Download(solicitud, rootPath, ref errMsg, paquete, false);
        }

        private IDescarga Download(ISolicitud solicitud, string rootPath, ref string errMsg, IPaquete paquete, bool emptyIsError)
        {
            var descarga = new CLS_DescargaInfo
            {
                IdSolicitud = solicitud.IdSolicitud,
                RFCSolicitante = solicitud.RFCSolicitante,
                IdPaquete = paquete.IdPaquete
            };
            try
            {
                var certificate = LoadCertificate();
                string token = Authenticate(certificate);
                var attributes = new List<KeyValuePair<string, string>>
                {
                    Pair("IdPaquete", paquete.IdPaquete),
                    Pair("RfcSolicitante", solicitud.RFCSolicitante)
                };
                XDocument response = Call(GetUrl("IDescargaMasivaTercerosService", DescargaMasivaUrl),
                    "http://DescargaMasivaTerceros.sat.gob.mx/IDescargaMasivaTercerosService/Descargar",
                    BuildSignedRequest("PeticionDescargaMasivaTercerosEntrada", "peticionDescarga", attributes, certificate), token);

                XElement respuesta = response.Descendants().FirstOrDefault(x => x.Name.LocalName == "respuesta");
                descarga.CodEstatus = (string)respuesta?.Attribute("CodEstatus");
                descarga.Mensaje = (string)respuesta?.Attribute("Mensaje");
                string content = response.Descendants().FirstOrDefault(x => x.Name.LocalName == "Paquete")?.Value;
                if (string.IsNullOrWhiteSpace(content))
                {
                    if (!emptyIsError)
                        return null;
                    errMsg = string.Format("{0} - {1}", descarga.CodEstatus, descarga.Mensaje);
                    return descarga;
                }

                Directory.CreateDirectory(rootPath);
                descarga.NombreZip = paquete.IdPaquete + ".zip";
                descarga.RutaZip = Path.Combine(rootPath, descarga.NombreZip);
                File.WriteAllBytes(descarga.RutaZip, Convert.FromBase64String(content.Trim()));
            }
            catch (Exception ex)
            {
                errMsg = ex.Message;
                RaiseError("DownloadFromSWSAT: " + ex.Message);
            }
            return descarga;
        }

        #endregion - Download -

        #region - SOAP -

        private X509Certificate2 LoadCertificate()
        {
            if (string.IsNullOrWhiteSpace(_pfxFullName) || !File.Exists(_pfxFullName))
                throw new FileNotFoundException(string.Format("No se encontró el certificado [{0}].", _pfxFullName));
            var certificate = new X509Certificate2(_pfxFullName, _pfxPassword, X509KeyStorageFlags.Exportable);
            if (!certificate.HasPrivateKey)
                throw new Exception("El certificado no contiene la llave privada.");
            return certificate;
        }

        private string GetUrl(string contract, string defaultUrl)
        {
            if (string.IsNullOrWhiteSpace(_configFileName))
                return defaultUrl;
            var serviceModel = new CLS_SupportServiceModel(contract, _configFileName);
            return serviceModel.EndpointAddress_?.Uri.ToString() ?? defaultUrl;
        }

        /// <summary>
        /// The token comes from a WS-Security header: a five-minute timestamp signed with the
        /// certificate, which travels as a binary security token.
        /// </summary>
        private string Authenticate(X509Certificate2 certificate)
        {
            var doc = new XmlDocument { PreserveWhitespace = true };
            DateTime created = DateTime.UtcNow;
            string tokenId = "uuid-" + Guid.NewGuid() + "-1";
            doc.LoadXml(
                "<s:Envelope xmlns:s=\"" + NsSoap + "\" xmlns:u=\"" + NsWsu + "\">" +
                "<s:Header><o:Security s:mustUnderstand=\"1\" xmlns:o=\"" + NsWsse + "\">" +
                "<u:Timestamp u:Id=\"_0\"><u:Created>" + created.ToString("yyyy-MM-ddTHH:mm:ss.fffZ") + "</u:Created>" +
                "<u:Expires>" + created.AddMinutes(5).ToString("yyyy-MM-ddTHH:mm:ss.fffZ") + "</u:Expires></u:Timestamp>" +
                "<o:BinarySecurityToken u:Id=\"" + tokenId + "\" ValueType=\"" + X509TokenType + "\" " +
                "EncodingType=\"http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-soap-message-security-1.0#Base64Binary\">" +
                Convert.ToBase64String(certificate.RawData) + "</o:BinarySecurityToken>" +
                "</o:Security></s:Header>" +
                "<s:Body><Autentica xmlns=\"" + NsAut + "\"/></s:Body></s:Envelope>");

            var signedXml = new WsuSignedXml(doc) { SigningKey = GetPrivateKey(certificate) };
            signedXml.SignedInfo.CanonicalizationMethod = SignedXml.XmlDsigExcC14NTransformUrl;
            signedXml.SignedInfo.SignatureMethod = SignedXml.XmlDsigRSASHA1Url;
            var reference = new Reference("#_0") { DigestMethod = SignedXml.XmlDsigSHA1Url };
            reference.AddTransform(new XmlDsigExcC14NTransform());
            signedXml.AddReference(reference);
            var tokenReference = doc.CreateElement("o", "SecurityTokenReference", NsWsse);
            var tokenReferenceUri = doc.CreateElement("o", "Reference", NsWsse);
            tokenReferenceUri.SetAttribute("ValueType", X509TokenType);
            tokenReferenceUri.SetAttribute("URI", "#" + tokenId);
            tokenReference.AppendChild(tokenReferenceUri);
            signedXml.KeyInfo = new KeyInfo();
            signedXml.KeyInfo.AddClause(new KeyInfoNode(tokenReference));
            signedXml.ComputeSignature();
            var security = doc.GetElementsByTagName("Security", NsWsse)[0];
            security.AppendChild(doc.ImportNode(signedXml.GetXml(), true));

            XDocument response = Call(GetUrl("IAutenticacion", AutenticacionUrl),
                "http://DescargaMasivaTerceros.gob.mx/IAutenticacion/Autentica", doc.OuterXml, null);
            string token = response.Descendants().FirstOrDefault(x => x.Name.LocalName == "AutenticaResult")?.Value;
            if (string.IsNullOrWhiteSpace(token))
                throw new Exception("El SAT no devolvió el token de autenticación.");
            return token;
        }

        /// <summary>
        /// &lt;des:operation&gt;&lt;des:element attributes&gt;signature&lt;/des:element&gt;&lt;/des:operation&gt;
        /// in a SOAP envelope; the signature is enveloped over the operation element and carries
        /// the certificate, its issuer and serial number.
        /// </summary>
        private string BuildSignedRequest(string operation, string element, List<KeyValuePair<string, string>> attributes, X509Certificate2 certificate)
        {
            var doc = new XmlDocument { PreserveWhitespace = true };
            var operationNode = doc.CreateElement("des", operation, NsDes);
            var elementNode = doc.CreateElement("des", element, NsDes);
            foreach (var attribute in attributes)
                elementNode.SetAttribute(attribute.Key, attribute.Value ?? string.Empty);
            operationNode.AppendChild(elementNode);
            doc.AppendChild(operationNode);

            var signedXml = new SignedXml(doc) { SigningKey = GetPrivateKey(certificate) };
            signedXml.SignedInfo.SignatureMethod = SignedXml.XmlDsigRSASHA1Url;
            var reference = new Reference(string.Empty) { DigestMethod = SignedXml.XmlDsigSHA1Url };
            reference.AddTransform(new XmlDsigEnvelopedSignatureTransform());
            signedXml.AddReference(reference);
            var x509Data = new KeyInfoX509Data(certificate);
            x509Data.AddIssuerSerial(certificate.Issuer, new System.Numerics.BigInteger(certificate.GetSerialNumber().Concat(new byte[] { 0 }).ToArray()).ToString());
            signedXml.KeyInfo = new KeyInfo();
            signedXml.KeyInfo.AddClause(x509Data);
            signedXml.ComputeSignature();
            elementNode.AppendChild(doc.ImportNode(signedXml.GetXml(), true));

            return "<s:Envelope xmlns:s=\"" + NsSoap + "\"><s:Header/><s:Body>" + operationNode.OuterXml + "</s:Body></s:Envelope>";
        }

        private static RSA GetPrivateKey(X509Certificate2 certificate)
        {
            return certificate.GetRSAPrivateKey() ?? throw new Exception("La llave del certificado no es RSA.");
        }

        private XDocument Call(string url, string soapAction, string envelope, string token)
        {
            var request = (HttpWebRequest)WebRequest.Create(url);
            request.Method = "POST";
            request.ContentType = "text/xml; charset=utf-8";
            request.Headers.Add("SOAPAction", soapAction);
            if (token != null)
                request.Headers.Add(HttpRequestHeader.Authorization, "WRAP access_token=\"" + token + "\"");
            byte[] body = Encoding.UTF8.GetBytes(envelope);
            using (var stream = request.GetRequestStream())
                stream.Write(body, 0, body.Length);
            try
            {
                using (var response = (HttpWebResponse)request.GetResponse())
                using (var reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8))
                    return XDocument.Parse(reader.ReadToEnd());
            }
            catch (WebException ex) when (ex.Response != null)
            {
                using (var reader = new StreamReader(ex.Response.GetResponseStream(), Encoding.UTF8))
                {
                    string fault = reader.ReadToEnd();
                    string message = null;
                    try { message = XDocument.Parse(fault).Descendants().FirstOrDefault(x => x.Name.LocalName == "faultstring")?.Value; } catch { }
                    throw new Exception(message ?? ex.Message);
                }
            }
        }

        private void RaiseError(string message)
        {
            OnRequestError?.Invoke(this, message);
        }

        private static KeyValuePair<string, string> Pair(string key, string value)
        {
            return new KeyValuePair<string, string>(key, value);
        }

        /// <summary>
        /// The timestamp is referenced by its wsu:Id, an attribute in the WS-Security utility
        /// namespace that SignedXml does not look at by itself.
        /// </summary>
        private class WsuSignedXml : SignedXml
        {
            public WsuSignedXml(XmlDocument document) : base(document) { }

            public override XmlElement GetIdElement(XmlDocument document, string idValue)
            {
                return base.GetIdElement(document, idValue)
                    ?? document.SelectSingleNode("//*[@*[local-name()='Id' and namespace-uri()='" + NsWsu + "']='" + idValue + "']") as XmlElement;
            }
        }

        #endregion - SOAP -
    }
}
