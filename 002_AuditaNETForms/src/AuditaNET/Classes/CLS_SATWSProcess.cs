/*
 * Drives the SAT bulk-download workflow for third-party CFDI: ask for a download, verify it, then
 * fetch its packages as zip files. Every request, verification and download method first calls
 * GetOrCreatePFX, which writes the certificate file and sets the shared static PasswordPfx. It
 * then gets a WRAP access token from GetToken using that file. Requests go out in one of two ways:
 * through generated WCF clients, with the token put in an Authorization HTTP header inside an
 * OperationContextScope, or as a hand-built SOAP envelope sent by the SOAP helper and read back
 * through XDocument lookups. The Signature* builders fill each service's signature block from the
 * same certificate. A small user32 helper brings an already open window with a given title to the
 * front.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Text;
using System.Windows.Forms;
using System.Xml.Linq;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;

using AuditaNET.Authenticator;
using AuditaNET.Downloader;
using AuditaNET.Requester;
using AuditaNET.Verifier;
using SOAP = ConnectorSATCore.BusinessLayer.CLS_WebService.SOAP;
using System.Linq;

using System.Web;

using System.Runtime.InteropServices;
using Org.BouncyCastle.X509;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.Crypto;

namespace AuditaNET.Classes
{   
        /// <summary>
        /// Stateless apart from the static PasswordPfx and FileNamePfX, which every workflow method
        /// overwrites. Concurrent callers therefore share and replace the same certificate path and
        /// password.
        /// </summary>
        public class CLS_SATWSProcess
        {
            #region "User32"
            /// <summary>
            /// Receives the handle as an Int32 because FindWindow below is declared to return int.
            /// CreateTagForm passes that value straight through.
            /// </summary>
            [DllImport("User32.dll")]
            static extern IntPtr SetForegroundWindow(Int32 hWnd);

            [DllImport("user32.dll")]
            static extern bool ShowWindow(IntPtr hWnd, Int32 nCmdShow);

            /// <summary>
            /// A return of 0 means no top-level window matched; CreateTagForm treats any other
            /// value as "already open".
            /// </summary>
            [DllImport("User32.dll")]
            static extern int FindWindow(string ClassName, string WindowName);
            #endregion

            #region "Propiedades"
            public string MssgGral { get; set; }
            /// <summary>
            /// Set only by GetOrCreatePFX. GetToken and the Signature* builders read it, so
            /// GetOrCreatePFX must run first in every flow, or an earlier or empty password is
            /// used.
            /// </summary>
            public static string PasswordPfx { get; set; }
            /// <summary>
            /// Holds the path returned by the latest GetOrCreatePFX call. It is passed with
            /// PasswordPfx to GetToken and to every signature builder.
            /// </summary>
            public static string FileNamePfX { get; set; }
            #endregion

            #region "Métodos"
            #region "Solicitud de Descarga"

            /// <summary>
            /// WCF-client variant of the download request. On success it copies IdSolicitud,
            /// CodEstatus and Mensaje from the reply into the ref argument and returns an empty
            /// string. Any exception, including from PFX creation or authentication, becomes the
            /// text "SendRequestWSSAT:" plus the message, so callers test for a non-empty result.
            /// </summary>
            [Obsolete("Este método quedó en desuso, ya que en 2022 el SAT cambió internamente sus WebServices y agregó nuevos parámetros a la solicitud, y cambiamos el código, pero con la misma url. (A este le pusimos OLD para marcarlo)")]
            public static string SendRequestWSSAT_OLD(ref CLS_SolicitudInfo SolicitudInfo
                                                , TipoDescargaMasivaTerceros Tipo = TipoDescargaMasivaTerceros.CFDI)
            {
                // The PFX step comes before GetToken because it is what sets PasswordPfx, which
                // the token call and the signature both read.
                try
                {
                    /*****************************************************************************************/
                    FileNamePfX = GetOrCreatePFX();
                    // The token is requested fresh on every call; nothing in this class keeps it
                    // between requests.
                    string token = GetToken(FileNamePfX, PasswordPfx);
                    /*****************************************************************************************/
                    var _Request = new SolicitudDescargaMasivaTercero()
                    {
                        RfcSolicitante = SolicitudInfo.RFCSolicitante,
                        RfcEmisor = SolicitudInfo.RFCEmisor,
                        RfcReceptor = SolicitudInfo.RFCReceptor,
                        FechaInicial = Convert.ToDateTime(SolicitudInfo.FechaInicial.ToString("s")),
                        FechaFinal = Convert.ToDateTime(SolicitudInfo.FechaFinal.ToString("s")),
                        TipoSolicitud = Tipo,
                        Signature = SignatureRequester(FileNamePfX, PasswordPfx)
                    };
                    /*****************************************************************************************/
                    RespuestaSolicitudDescMasTercero TResult = null;
                    /*****************************************************************************************/
                    var service = new SolicitaDescargaServiceClient();
                    // The scope ties OperationContext.Current to this client's channel. Without
                    // it, the Authorization header added below would not reach the
                    // SolicitaDescarga call.
                    using (new OperationContextScope(service.InnerChannel))
                    {
                        HttpRequestMessageProperty httpRequestProperty = new HttpRequestMessageProperty();
                        // The token is URL-decoded before it is wrapped in the WRAP
                        // access_token="..." form; the other WCF calls in this class put the token
                        // in as received.
                        httpRequestProperty.Headers["Authorization"] = "WRAP access_token=\"" + HttpUtility.UrlDecode(token) + "\"";
                        OperationContext.Current.OutgoingMessageProperties[HttpRequestMessageProperty.Name] = httpRequestProperty;
                        TResult = service.SolicitaDescarga(_Request);
                    }        

                    // A null reply is turned into an exception so that it reaches the catch below
                    // and comes back as an error string, not as a silent success.
                    if (TResult == null) throw new Exception("No se obtuvo la respuesta de la solicitud");
                    SolicitudInfo.IdSolicitud = TResult.IdSolicitud;
                    SolicitudInfo.CodEstatus = TResult.CodEstatus;
                    SolicitudInfo.Mensaje = TResult.Mensaje;
                    // The empty string is the success signal; the outcome itself travels back
                    // through the ref SolicitudInfo.
                    return String.Empty;
                }
                catch (Exception ex)
                {
                    // The prefix names this step, so a chained message reads like
                    // "SendRequestWSSAT:GetOrCreatePFX: ...".
                    return string.Format("SendRequestWSSAT:{0}", ex.Message);
                }
            }

            /// <summary>
            /// Current download request. It fills the generated request type, but sends it as a
            /// hand-built SOAP envelope through BuildRequestPOST and the SOAP helper, then parses
            /// the reply XML with ConvertToResponseSAT. An empty RFCReceptor becomes a one-element
            /// array holding "", which AppendSolicitudToBody writes as an empty RfcReceptor
            /// element. The dates are formatted with "s" and parsed back, so any fractional seconds
            /// are dropped before they are written. Success and failure are reported the same way
            /// as in the WCF variant above.
            /// </summary>
            public static string SendRequestWSSAT(ref CLS_SolicitudInfo SolicitudInfo, TipoDescargaMasivaTerceros Tipo = TipoDescargaMasivaTerceros.CFDI)
            {
                // Any failure below, including a missing PFX, a failed token or a malformed reply,
                // ends in the catch and comes back as a "SendRequestWSSAT:" string.
                try
                {
                    /*****************************************************************************************/
                    FileNamePfX = GetOrCreatePFX();
                    string token = GetToken(FileNamePfX, PasswordPfx);
                    /*****************************************************************************************/

                    var _Request = new AuditaNET.SolicitaDescargaService.SolicitudDescargaMasivaTercero()
                    {
                        RfcSolicitante = SolicitudInfo.RFCSolicitante,
                        RfcEmisor = SolicitudInfo.RFCEmisor,
                        RfcReceptores = (string.IsNullOrEmpty(SolicitudInfo.RFCReceptor) ? new string[] { "" } : new string[] { SolicitudInfo.RFCReceptor }),
                        FechaInicial = Convert.ToDateTime(SolicitudInfo.FechaInicial.ToString("s")),
                        FechaFinal = Convert.ToDateTime(SolicitudInfo.FechaFinal.ToString("s")),
                        TipoSolicitud = (Tipo == TipoDescargaMasivaTerceros.CFDI ? AuditaNET.SolicitaDescargaService.TipoDescargaMasivaTerceros.CFDI : AuditaNET.SolicitaDescargaService.TipoDescargaMasivaTerceros.Metadata),
                        FechaFinalSpecified = true,
                        FechaInicialSpecified = true,
                        Signature = SignatureSolicitaDescargaService(FileNamePfX, PasswordPfx)
                    };

                    // The endpoint handed to the SOAP helper is the service's WSDL address;
                    // BuildRequestPOST builds its HttpWebRequest against the same address.
                    SOAP _WsInstance = new SOAP("https://cfdidescargamasivasolicitud.clouda.sat.gob.mx/SolicitaDescargaService.svc?wsdl");
                    // Carries the token, the SOAPAction header and the full envelope text; the
                    // helper only has to send it.
                    var _Wrequest = BuildRequestPOST(_Request, token);
                    SOAP.WsResponseInfo _Wresponse = new SOAP.WsResponseInfo();
                    // ConvertToResponseSAT returns null only when Invoke gives no response or no
                    // parsed XML. That null is caught by the check just below.
                    AuditaNET.SolicitaDescargaService.RespuestaSolicitudDescMasTercero TResult = ConvertToResponseSAT(_WsInstance.Invoke(_Wrequest));

                    // A reply that has XML but lacks the expected attributes still produces an
                    // object here, with empty strings in its fields rather than an exception.
                    if (TResult == null) throw new Exception("No se obtuvo la respuesta de la solicitud");
                    SolicitudInfo.IdSolicitud = TResult.IdSolicitud;
                    SolicitudInfo.CodEstatus = TResult.CodEstatus;
                    SolicitudInfo.Mensaje = TResult.Mensaje;
                    return String.Empty;
                }
                catch (Exception ex)
                {
                    return string.Format("SendRequestWSSAT:{0}", ex.Message);
                }
            }

            /****************************/
            private static AuditaNET.SolicitaDescargaService.RespuestaSolicitudDescMasTercero ConvertToResponseSAT(SOAP.WsResponseInfo responseLorvavex)
            {
                // Starts as null so that a missing response or a missing ResponseXml reaches the
                // caller's null check unchanged.
                AuditaNET.SolicitaDescargaService.RespuestaSolicitudDescMasTercero result = null;

                // Once past this check, the result is never null. Each field is either the
                // attribute text or an empty string when GetValueFromResponse cannot follow the
                // path.
                if (responseLorvavex != null && responseLorvavex.ResponseXml != null)
                {
                    // The path is Envelope, Body, SolicitaDescargaResponse,
                    // SolicitaDescargaResult, and its last entry is an attribute name. The
                    // attribute names carry no namespace, because unprefixed XML attributes are in
                    // no namespace.
                    string IdSolicitud = GetValueFromResponse(responseLorvavex.ResponseXml, new string[] { "{http://schemas.xmlsoap.org/soap/envelope/}Envelope", "{http://schemas.xmlsoap.org/soap/envelope/}Body", "{http://DescargaMasivaTerceros.sat.gob.mx}SolicitaDescargaResponse", "{http://DescargaMasivaTerceros.sat.gob.mx}SolicitaDescargaResult", "IdSolicitud" });
                    string CodEstatus = GetValueFromResponse(responseLorvavex.ResponseXml, new string[] { "{http://schemas.xmlsoap.org/soap/envelope/}Envelope", "{http://schemas.xmlsoap.org/soap/envelope/}Body", "{http://DescargaMasivaTerceros.sat.gob.mx}SolicitaDescargaResponse", "{http://DescargaMasivaTerceros.sat.gob.mx}SolicitaDescargaResult", "CodEstatus" });
                    string Mensaje = GetValueFromResponse(responseLorvavex.ResponseXml, new string[] { "{http://schemas.xmlsoap.org/soap/envelope/}Envelope", "{http://schemas.xmlsoap.org/soap/envelope/}Body", "{http://DescargaMasivaTerceros.sat.gob.mx}SolicitaDescargaResponse", "{http://DescargaMasivaTerceros.sat.gob.mx}SolicitaDescargaResult", "Mensaje" });

                    result = new AuditaNET.SolicitaDescargaService.RespuestaSolicitudDescMasTercero()
                    {
                        IdSolicitud = IdSolicitud
                        ,
                        CodEstatus = CodEstatus
                        ,
                        Mensaje = Mensaje
                    };
                }

                return result;
            }


            /// <summary>
            /// Walks an element path given as expanded names. The first entry is matched against
            /// the document root, middle entries against child elements, and the last entry is read
            /// as an attribute of the element reached. With five entries, ctr 0 to 3 step down four
            /// elements and ctr 4 reads the attribute. Any missing element or attribute returns an
            /// empty string. A one-entry tree only ever takes the ctr == 0 branch, so it returns an
            /// empty string without reading any attribute.
            /// </summary>
            private static string GetValueFromResponse(XDocument XD, string[] tree)
            {
                string result = string.Empty;
                XElement childElement = null;
                int ctr = 0;
                foreach (string nodeName in tree)
                {
                    // The ctr == 0 test is checked before the last-entry test, so a path of length
                    // one is treated as a root lookup rather than as an attribute.
                    if (ctr == 0)
                    {
                        childElement = XD.Element(nodeName);
                    }
                    else if (ctr == tree.Length - 1)
                    {
                        // The count check comes first because Attribute(name) returns null when
                        // the attribute is absent, and reading .Value on it would throw.
                        if (childElement.Attributes(nodeName).Count() == 0) return string.Empty;
                        result = childElement.Attribute(nodeName).Value;
                    }
                    else
                    {
                        childElement = childElement.Element(nodeName);
                    }
                    ctr++;
                    // This check after each step stops the next iteration from calling Element on
                    // null. After the attribute step, childElement is still the element that was
                    // found, so the loop ends normally and returns the value.
                    if (childElement == null) return string.Empty;
                }

                return result;
            }

          
            /// <summary>
            /// Builds the raw POST for SolicitaDescarga: an HttpWebRequest with the SOAPAction,
            /// Authorization, content type and Accept headers, plus the envelope text in
            /// CustomSoapRequestString. Unlike the WCF path in SendRequestWSSAT_OLD, the token goes
            /// into the header as received, without URL-decoding. The order of the body lines
            /// matters; see the note at the AppendSolicitudToBody call.
            /// </summary>
            private static SOAP.WsRequestInfo BuildRequestPOST(AuditaNET.SolicitaDescargaService.SolicitudDescargaMasivaTercero request, string token)
            {
                SOAP.WsRequestInfo result = new SOAP.WsRequestInfo();
                // Despite its name, ACTION is the URL the HttpWebRequest is created for. The SOAP
                // action itself is the interface operation URI set just below.
                string ACTION = "https://cfdidescargamasivasolicitud.clouda.sat.gob.mx/SolicitaDescargaService.svc?WSDL";
                result.SoapAction = "http://DescargaMasivaTerceros.sat.gob.mx/ISolicitaDescargaService/SolicitaDescarga";
                result.MethodName = "SolicitaDescarga";
                result.CustomHttpRequest = (HttpWebRequest)WebRequest.Create(ACTION);
                result.CustomHttpRequest.UserAgent = "RalleNia";
                result.CustomHttpRequest.Method = "POST";
                result.CustomHttpRequest.Headers.Add("SOAPAction", "http://DescargaMasivaTerceros.sat.gob.mx/ISolicitaDescargaService/SolicitaDescarga");
                result.CustomHttpRequest.Headers.Add("Authorization", string.Format("WRAP access_token=\"{0}\"", token));
                result.CustomHttpRequest.ContentType = "text/xml;charset=\"utf-8\"";
                result.CustomHttpRequest.Accept = "text/xml";
                // The timeout is in milliseconds: 3600000 ms is 60 minutes, so a slow reply is not
                // cut off at the framework default.
                result.CustomHttpRequest.Timeout = 3600000;
                /******************************************************/
                StringBuilder spWs = new StringBuilder();
                /******************************************************/
                spWs.AppendLine(string.Format("<?xml version=\"1.0\" encoding=\"utf-8\"?>"));
                // The soap prefix is declared on the envelope; only Envelope and Body use it.
                spWs.AppendLine(string.Format("<soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\">"));
                /******************************************************/
                spWs.AppendLine(string.Format("<soap:Body>"));
                // The default namespace set here is inherited by solicitud and all of its
                // children, except the Signature element, which declares its own.
                spWs.AppendLine(string.Format("<SolicitaDescarga xmlns=\"http://DescargaMasivaTerceros.sat.gob.mx\">"));
                /******************************************************/
                spWs.AppendLine(string.Format("<solicitud "));
                // The solicitud start tag is left open by "<solicitud ". AppendSolicitudToBody
                // supplies its attributes and closes the tag with the '>' on its
                // RfcACuentaTerceros line. That is why it must run directly after the open tag and
                // before the signature is appended as a child element.
                AppendSolicitudToBody(ref spWs, request);
                AppendSignatureToBody(ref spWs, request);
                spWs.AppendLine(string.Format("</solicitud>"));
                /******************************************************/
                spWs.AppendLine(string.Format("</SolicitaDescarga>"));
                spWs.AppendLine(string.Format("</soap:Body>"));
                spWs.AppendLine(string.Format("</soap:Envelope>"));
                /******************************************************/
                string request_request = spWs.ToString();
                // The helper sends this string as the body; nothing here checks that the XML is
                // well formed.
                result.CustomSoapRequestString = request_request;
                /******************************************************/
                return result;
            }

            /// <summary>
            /// Writes the solicitud attributes one per line, then the RfcReceptores child. Dates
            /// use the sortable "s" format, which has no time zone or fraction, for example
            /// 2000-01-31T23:59:59. In the RFC values, '&amp;' is turned into "&amp;amp;" so it
            /// does not start an entity. A null RfcEmisor is written as an empty attribute, while a
            /// null RfcSolicitante throws here, and SendRequestWSSAT turns that into its error
            /// string.
            /// </summary>
            private static void AppendSolicitudToBody(ref StringBuilder spWs, AuditaNET.SolicitaDescargaService.SolicitudDescargaMasivaTercero request)
            {
                spWs.AppendLine(string.Format("FechaInicial=\"{0}\"", request.FechaInicial.ToString("s")));
                spWs.AppendLine(string.Format("FechaFinal=\"{0}\"", request.FechaFinal.ToString("s")));
                spWs.AppendLine(string.Format("RfcEmisor=\"{0}\"", (request.RfcEmisor ?? "").Replace("&", "&amp;")));
                spWs.AppendLine(string.Format("RfcSolicitante=\"{0}\"", request.RfcSolicitante.Replace("&", "&amp;")));
                // The enum is written by its ToString, so the attribute holds the member name,
                // CFDI or Metadata, not a number.
                spWs.AppendLine(string.Format("TipoSolicitud=\"{0}\"", request.TipoSolicitud));
                // RfcACuentaTerceros is always written empty. The '>' at the end of this line is
                // what closes the solicitud start tag opened in BuildRequestPOST.
                spWs.AppendLine(string.Format("RfcACuentaTerceros=\"{0}\">", string.Empty));
                spWs.AppendLine(string.Format("<RfcReceptores>"));
                // Only the first receptor is used. A null array, an empty array, or a first entry
                // that is null or whitespace produces <RfcReceptor/>. For example, an empty
                // RFCReceptor becomes { "" } in SendRequestWSSAT and ends up here as the empty
                // element.
                if (request.RfcReceptores != null && request.RfcReceptores.Length > 0 && !string.IsNullOrWhiteSpace((request.RfcReceptores[0] ?? "").ToString()))
                    spWs.AppendLine(string.Format("<RfcReceptor>{0}</RfcReceptor>", (request.RfcReceptores[0] ?? "").ToString().Replace("&", "&amp;")));
                else
                    spWs.AppendLine(string.Format("<RfcReceptor/>"));
                spWs.AppendLine(string.Format("</RfcReceptores>"));
            }
            /// <summary>
            /// Writes an XML-DSig Signature block inside solicitud. The algorithm URIs are literal
            /// text in this method; the Algorithm fields of the SignatureType are not read. Only
            /// the digest, the signature value, the issuer name, the serial number and the
            /// certificate bytes come from the request. Byte arrays are written as Base64, and the
            /// issuer name and serial number as plain text.
            /// </summary>
            private static void AppendSignatureToBody(ref StringBuilder spWs, AuditaNET.SolicitaDescargaService.SolicitudDescargaMasivaTercero request)
            {
                // Reads the DigestValue that SignatureSolicitaDescargaService filled from
                // certificate.GetCertHash().
                var encodedSignedInfoDigestValue = Convert.ToBase64String(request.Signature.SignedInfo.Reference.DigestValue);
                // An offset of 0 with the full length encodes the whole array, so this gives the
                // same result as the one-argument overload.
                var encodedSignatureValue = Convert.ToBase64String(request.Signature.SignatureValue, 0, request.Signature.SignatureValue.Length);
                var encodedKeyInfoIssuerName = request.Signature.KeyInfo.X509Data.X509IssuerSerial.X509IssuerName;
                var encodedKeyInfoSerialNumber = request.Signature.KeyInfo.X509Data.X509IssuerSerial.X509SerialNumber;
                // This is the certificate's raw DER bytes (RawData), Base64-encoded into
                // X509Certificate.
                var encodedKeyInfoX509Certificate = Convert.ToBase64String(request.Signature.KeyInfo.X509Data.X509Certificate, 0, request.Signature.KeyInfo.X509Data.X509Certificate.Length);
                /******************************************************/
                spWs.AppendLine(string.Format("<Signature xmlns=\"http://www.w3.org/2000/09/xmldsig#\">"));
                spWs.AppendLine(string.Format("<SignedInfo>"));
                spWs.AppendLine(string.Format("<CanonicalizationMethod Algorithm=\"http://www.w3.org/TR/2001/REC-xml-c14n-20010315\"/>"));
                spWs.AppendLine(string.Format("<SignatureMethod Algorithm=\"http://www.w3.org/2000/09/xmldsig#rsa-sha1\"/>"));
                // The empty URI with the enveloped-signature transform refers to the document that
                // contains this Signature element.
                spWs.AppendLine(string.Format("<Reference URI=\"\">"));
                spWs.AppendLine(string.Format("<Transforms>"));
                spWs.AppendLine(string.Format("<Transform Algorithm=\"http://www.w3.org/2000/09/xmldsig#enveloped-signature\"/>"));
                spWs.AppendLine(string.Format("</Transforms>"));
                spWs.AppendLine(string.Format("<DigestMethod Algorithm=\"http://www.w3.org/2000/09/xmldsig#sha1\"/>"));
                spWs.AppendLine(string.Format("<DigestValue>{0}</DigestValue>", encodedSignedInfoDigestValue));
                spWs.AppendLine(string.Format("</Reference>"));
                spWs.AppendLine(string.Format("</SignedInfo>"));
                /******************************************************/
                spWs.AppendLine(string.Format("<SignatureValue>{0}</SignatureValue>", encodedSignatureValue));
                spWs.AppendLine(string.Format("<KeyInfo>"));
                spWs.AppendLine(string.Format("<X509Data>"));
                spWs.AppendLine(string.Format("<X509IssuerSerial>"));
                spWs.AppendLine(string.Format("<X509IssuerName>{0}</X509IssuerName>", encodedKeyInfoIssuerName));
                spWs.AppendLine(string.Format("<X509SerialNumber>{0}</X509SerialNumber>", encodedKeyInfoSerialNumber));
                spWs.AppendLine(string.Format("</X509IssuerSerial>"));
                spWs.AppendLine(string.Format("<X509Certificate>{0}</X509Certificate>", encodedKeyInfoX509Certificate));
                spWs.AppendLine(string.Format("</X509Data>"));
                spWs.AppendLine(string.Format("</KeyInfo>"));
                spWs.AppendLine(string.Format("</Signature>"));
            }

            /// <summary>
            /// Fills the Requester proxy's SignatureType from the PFX at path, loading the
            /// certificate from disk on every call. DigestValue is the certificate hash,
            /// SignatureValue is the bytes from GetPublicKey, and KeyInfo carries the issuer name,
            /// the serial number as a hex string, and the DER bytes. The Algorithm fields get the
            /// fixed text shown. SendRequestWSSAT_OLD uses it, and a wrong password or a missing
            /// file throws into that caller's catch.
            /// </summary>
            public static AuditaNET.Requester.SignatureType SignatureRequester(string path, string password)
            {
                var certificate = new X509Certificate2(path, password, X509KeyStorageFlags.DefaultKeySet);
                var result = new AuditaNET.Requester.SignatureType();

                result.SignedInfo = new AuditaNET.Requester.SignedInfoType();
                result.SignedInfo.CanonicalizationMethod = new AuditaNET.Requester.CanonicalizationMethodType();
                result.SignedInfo.CanonicalizationMethod.Algorithm = "Algorithm";
                result.SignedInfo.SignatureMethod = new AuditaNET.Requester.SignatureMethodType();
                result.SignedInfo.SignatureMethod.Algorithm = "Algorithm";
                result.SignedInfo.Reference = new AuditaNET.Requester.ReferenceType()
                {
                    DigestMethod = new AuditaNET.Requester.DigestMethodType() { Algorithm = "Algorithm" },
                    DigestValue = certificate.GetCertHash()
                };
                result.SignatureValue = certificate.GetPublicKey();
                result.KeyInfo = new AuditaNET.Requester.KeyInfoType()
                {
                    X509Data = new AuditaNET.Requester.X509DataType()
                    {
                        X509IssuerSerial = new AuditaNET.Requester.X509IssuerSerialType()
                        {
                            X509IssuerName = certificate.IssuerName.Name,
                            X509SerialNumber = certificate.GetSerialNumberString()
                        },
                        X509Certificate = certificate.RawData
                    }
                };
                return result;
            }

            /// <summary>
            /// Same content as SignatureRequester, but built on the SolicitaDescargaService proxy
            /// types for SendRequestWSSAT. Its values are not serialized by WCF:
            /// AppendSignatureToBody reads them and writes its own XML.
            /// </summary>
            public static AuditaNET.SolicitaDescargaService.SignatureType SignatureSolicitaDescargaService(string path, string password)
            {
                var certificate = new X509Certificate2(path, password, X509KeyStorageFlags.DefaultKeySet);
                var result = new AuditaNET.SolicitaDescargaService.SignatureType();

                result.SignedInfo = new AuditaNET.SolicitaDescargaService.SignedInfoType();
                result.SignedInfo.CanonicalizationMethod = new AuditaNET.SolicitaDescargaService.CanonicalizationMethodType();
                result.SignedInfo.CanonicalizationMethod.Algorithm = "Algorithm";
                result.SignedInfo.SignatureMethod = new AuditaNET.SolicitaDescargaService.SignatureMethodType();
                result.SignedInfo.SignatureMethod.Algorithm = "Algorithm";
                result.SignedInfo.Reference = new AuditaNET.SolicitaDescargaService.ReferenceType()
                {
                    DigestMethod = new AuditaNET.SolicitaDescargaService.DigestMethodType() { Algorithm = "Algorithm" },
                    DigestValue = certificate.GetCertHash()
                };
                // GetPublicKey returns the key bytes from the certificate. These are what
                // AppendSignatureToBody Base64-encodes into SignatureValue.
                result.SignatureValue = certificate.GetPublicKey();
                result.KeyInfo = new AuditaNET.SolicitaDescargaService.KeyInfoType()
                {
                    X509Data = new AuditaNET.SolicitaDescargaService.X509DataType()
                    {
                        X509IssuerSerial = new AuditaNET.SolicitaDescargaService.X509IssuerSerialType()
                        {
                            X509IssuerName = certificate.IssuerName.Name,
                            X509SerialNumber = certificate.GetSerialNumberString()
                        },
                        X509Certificate = certificate.RawData
                    }
                };
                return result;
            }

            #endregion


            #region "Verificación Solicitud de Descarga"
            /// <summary>
            /// WCF verification of a request id. It maps the reply into a CLS_VerificacionInfo and
            /// also writes the status and its enum name back into the ref SolicitudInfo. Any
            /// exception, including a null reply, returns null with no message, so the caller only
            /// learns that verification failed.
            /// </summary>
            [Obsolete("Este método quedó en desuso, ya que en 2022 el SAT cambió internamente sus WebServices, y cambiamos el código, pero con la misma url. (A este le pusimos OLD para marcarlo)")]
            public static CLS_VerificacionInfo VerifyRequestWSSAT_OLD(ref CLS_SolicitudInfo SolicitudInfo)
            {
                try
                {
                    /*****************************************************************************************/
                    FileNamePfX = GetOrCreatePFX();
                    // The token is requested again here, so verification works without any state
                    // left over from the download request call.
                    string token = GetToken(FileNamePfX, PasswordPfx);
                    /*****************************************************************************************/
                    var request = new VerificaSolicitudDescargaMasivaTercero()
                    {
                        IdSolicitud = SolicitudInfo.IdSolicitud,
                        RfcSolicitante = SolicitudInfo.RFCSolicitante,
                        Signature = SignatureVerifier(FileNamePfX, PasswordPfx)
                    };
                    var service = new VerificaSolicitudDescargaServiceClient();
                    RespuestaVerificaSolicitudDescMasTercero TResult = null;
                    /*****************************************************************************************/
                    using (new OperationContextScope(service.InnerChannel))
                    {
                        HttpRequestMessageProperty httpRequestProperty = new HttpRequestMessageProperty();
                        // This Authorization value uses the token as returned by GetToken, without
                        // URL-decoding.
                        httpRequestProperty.Headers["Authorization"] = "WRAP access_token=\"" + token + "\"";
                        OperationContext.Current.OutgoingMessageProperties[HttpRequestMessageProperty.Name] = httpRequestProperty;
                        TResult = service.VerificaSolicitudDescarga(request);
                    }
                    /*****************************************************************************************/
                    if (TResult == null) throw new Exception("No se obtuvo la respuesta de la verificación");

                    // A null IdsPaquetes array gives an empty package list, not a null one, so
                    // later code can count packages safely.
                    List<ConnectorSATCore.EntityObjects.Interfaces.IPaquete> _ListPaquetes = new List<ConnectorSATCore.EntityObjects.Interfaces.IPaquete>();
                    if (TResult.IdsPaquetes != null)
                    {
                        foreach (var iPaquete in TResult.IdsPaquetes)
                        {
                            _ListPaquetes.Add(new CLS_PaqueteInfo() { IdPaquete = iPaquete });
                        }
                    }
                    // EstadoSolicitud is cast to int before ToString, so the stored text is the
                    // number, e.g. 3 becomes "3". IdsPaquete joins the ids with '|', so ids P1 and
                    // P2 become "P1|P2". EstatusAuditaNET reuses the same number as a
                    // SolicitudSAT.Status, so this relies on the two numberings matching.
                    CLS_VerificacionInfo VerificacionInfo = new CLS_VerificacionInfo()
                    {
                        EstadoSolicitud = ((int)TResult.EstadoSolicitud).ToString(),
                        CodigoEstadoSolicitud = TResult.CodigoEstadoSolicitud,
                        CodEstatus = TResult.CodEstatus,
                        Mensaje = TResult.Mensaje,
                        NumeroCFDIs = TResult.NumeroCFDIs,
                        RFCSolicitante = SolicitudInfo.RFCSolicitante,
                        IdSolicitud = SolicitudInfo.IdSolicitud,
                        IdsPaquete = TResult.IdsPaquetes != null ? string.Join("|", TResult.IdsPaquetes) : string.Empty,
                        Paquetes = _ListPaquetes,
                        EstatusAuditaNET = (SolicitudSAT.Status)TResult.EstadoSolicitud
                    };
                    // The status is copied back so the caller's SolicitudInfo is current without
                    // reading the returned object. Enum.GetName returns null for a number that
                    // SolicitudSAT.Status does not define.
                    SolicitudInfo.EstatusAuditaNET = (SolicitudSAT.Status)VerificacionInfo.EstatusAuditaNET;
                    SolicitudInfo.DescEstatusAuditaNET = Enum.GetName(typeof(SolicitudSAT.Status), SolicitudInfo.EstatusAuditaNET);
                    return VerificacionInfo;                  
                }
                catch (Exception ex)
                {
                    return null;
                }
            }

            /// <summary>
            /// Current verification call. It has the same flow and mapping as the WCF variant
            /// above, using the VerificaSolicitudDescargaService proxy and
            /// SignatureVerifierService. On any exception it returns null.
            /// </summary>
            public static CLS_VerificacionInfo VerifyRequestWSSAT(ref CLS_SolicitudInfo SolicitudInfo)
            {
                try
                {
                    /*****************************************************************************************/
                    FileNamePfX = GetOrCreatePFX();
                    string token = GetToken(FileNamePfX, PasswordPfx);
                    /*****************************************************************************************/
                    var request = new AuditaNET.VerificaSolicitudDescargaService.VerificaSolicitudDescargaMasivaTercero()
                    {
                        IdSolicitud = SolicitudInfo.IdSolicitud,
                        RfcSolicitante = SolicitudInfo.RFCSolicitante,
                        Signature = SignatureVerifierService(FileNamePfX, PasswordPfx)
                    };
                    // A new client is created per call and is not closed here.
                    var service = new AuditaNET.VerificaSolicitudDescargaService.VerificaSolicitudDescargaServiceClient();
                    AuditaNET.VerificaSolicitudDescargaService.RespuestaVerificaSolicitudDescMasTercero TResult = null;
                    /*****************************************************************************************/
                    using (new OperationContextScope(service.InnerChannel))
                    {
                        HttpRequestMessageProperty httpRequestProperty = new HttpRequestMessageProperty();
                        httpRequestProperty.Headers["Authorization"] = "WRAP access_token=\"" + token + "\"";
                        OperationContext.Current.OutgoingMessageProperties[HttpRequestMessageProperty.Name] = httpRequestProperty;
                        TResult = service.VerificaSolicitudDescarga(request);
                    }
                    /*****************************************************************************************/
                    if (TResult == null) throw new Exception("No se obtuvo la respuesta de la verificación");

                    List<ConnectorSATCore.EntityObjects.Interfaces.IPaquete> _ListPaquetes = new List<ConnectorSATCore.EntityObjects.Interfaces.IPaquete>();
                    if (TResult.IdsPaquetes != null)
                    {
                        foreach (var iPaquete in TResult.IdsPaquetes)
                        {
                            _ListPaquetes.Add(new CLS_PaqueteInfo() { IdPaquete = iPaquete });
                        }
                    }
                    CLS_VerificacionInfo VerificacionInfo = new CLS_VerificacionInfo()
                    {
                        EstadoSolicitud = TResult.EstadoSolicitud.ToString(),
                        CodigoEstadoSolicitud = TResult.CodigoEstadoSolicitud,
                        CodEstatus = TResult.CodEstatus,
                        Mensaje = TResult.Mensaje,
                        NumeroCFDIs = TResult.NumeroCFDIs,
                        RFCSolicitante = SolicitudInfo.RFCSolicitante,
                        IdSolicitud = SolicitudInfo.IdSolicitud,
                        IdsPaquete = TResult.IdsPaquetes != null ? string.Join("|", TResult.IdsPaquetes) : string.Empty,
                        Paquetes = _ListPaquetes,
                        EstatusAuditaNET = (SolicitudSAT.Status)TResult.EstadoSolicitud
                    };
                    SolicitudInfo.EstatusAuditaNET = (SolicitudSAT.Status)VerificacionInfo.EstatusAuditaNET;
                    SolicitudInfo.DescEstatusAuditaNET = Enum.GetName(typeof(SolicitudSAT.Status), SolicitudInfo.EstatusAuditaNET);
                    return VerificacionInfo;                  
                }
                catch (Exception ex)
                {
                    return null;
                }
            }

            /// <summary>
            /// Verifier-proxy copy of the signature builder, used by VerifyRequestWSSAT_OLD. It
            /// fills the same fields from the certificate at path as SignatureRequester.
            /// </summary>
            public static AuditaNET.Verifier.SignatureType SignatureVerifier(string path, string password)
            {
                var certificate = new X509Certificate2(path, password, X509KeyStorageFlags.DefaultKeySet);
                var result = new AuditaNET.Verifier.SignatureType();

                result.SignedInfo = new AuditaNET.Verifier.SignedInfoType();
                result.SignedInfo.CanonicalizationMethod = new AuditaNET.Verifier.CanonicalizationMethodType();
                result.SignedInfo.CanonicalizationMethod.Algorithm = "Algorithm";
                result.SignedInfo.SignatureMethod = new AuditaNET.Verifier.SignatureMethodType();
                result.SignedInfo.SignatureMethod.Algorithm = "Algorithm";
                result.SignedInfo.Reference = new AuditaNET.Verifier.ReferenceType()
                {
                    DigestMethod = new AuditaNET.Verifier.DigestMethodType() { Algorithm = "Algorithm" },
                    DigestValue = certificate.GetCertHash()
                };
                result.SignatureValue = certificate.GetPublicKey();
                result.KeyInfo = new AuditaNET.Verifier.KeyInfoType()
                {
                    X509Data = new AuditaNET.Verifier.X509DataType()
                    {
                        X509IssuerSerial = new AuditaNET.Verifier.X509IssuerSerialType()
                        {
                            X509IssuerName = certificate.IssuerName.Name,
                            X509SerialNumber = certificate.GetSerialNumberString()
                        },
                        X509Certificate = certificate.RawData
                    }
                };
                return result;
            }

            /// <summary>
            /// VerificaSolicitudDescargaService-proxy copy of the signature builder, used by
            /// VerifyRequestWSSAT. The values match SignatureVerifier; only the target types
            /// differ.
            /// </summary>
            public static AuditaNET.VerificaSolicitudDescargaService.SignatureType SignatureVerifierService(string path, string password)
            {
                var certificate = new X509Certificate2(path, password, X509KeyStorageFlags.DefaultKeySet);
                var result = new AuditaNET.VerificaSolicitudDescargaService.SignatureType();

                result.SignedInfo = new AuditaNET.VerificaSolicitudDescargaService.SignedInfoType();
                result.SignedInfo.CanonicalizationMethod = new AuditaNET.VerificaSolicitudDescargaService.CanonicalizationMethodType();
                result.SignedInfo.CanonicalizationMethod.Algorithm = "Algorithm";
                result.SignedInfo.SignatureMethod = new AuditaNET.VerificaSolicitudDescargaService.SignatureMethodType();
                result.SignedInfo.SignatureMethod.Algorithm = "Algorithm";
                result.SignedInfo.Reference = new AuditaNET.VerificaSolicitudDescargaService.ReferenceType()
                {
                    DigestMethod = new AuditaNET.VerificaSolicitudDescargaService.DigestMethodType() { Algorithm = "Algorithm" },
                    DigestValue = certificate.GetCertHash()
                };
                result.SignatureValue = certificate.GetPublicKey();
                result.KeyInfo = new AuditaNET.VerificaSolicitudDescargaService.KeyInfoType()
                {
                    X509Data = new AuditaNET.VerificaSolicitudDescargaService.X509DataType()
                    {
                        X509IssuerSerial = new AuditaNET.VerificaSolicitudDescargaService.X509IssuerSerialType()
                        {
                            X509IssuerName = certificate.IssuerName.Name,
                            X509SerialNumber = certificate.GetSerialNumberString()
                        },
                        X509Certificate = certificate.RawData
                    }
                };
                return result;
            }

        #endregion


            #region "Descarga"
            /// <summary>
            /// Downloads every package listed in the stored verification for
            /// SolicitudInfo.IdSolicitud into PathDownload\IdSolicitud\&lt;IdPaquete&gt;.zip. It
            /// returns one CLS_DescargaInfo per package that was saved. Failures never throw out of
            /// this method: package-level errors are appended to ErrorMssgOutput and the loop goes
            /// on to the next package. Setup errors end the method with whatever list has been
            /// built so far.
            /// </summary>
            public static List<CLS_DescargaInfo> DownloadFromSWSAT(ref CLS_SolicitudInfo SolicitudInfo, string PathDownload, ref string ErrorMssgOutput)
            {
                List<CLS_DescargaInfo> _Result = new List<CLS_DescargaInfo>();
                try
                {
                    /*****************************************************************************************/
                    CLS_VerificacionInfo VerificacionInfo = new CLS_Verificacion_BAL()
                        .GetEntityObjectByFilter(string.Format("{0}='{1}'", "IdSolicitud", (SolicitudInfo.IdSolicitud ?? "").Replace("'", "''")));
                    // Verification must have been stored beforehand; without it, or with a null or
                    // empty package list, the method returns an empty list and the reason is
                    // appended.
                    if (VerificacionInfo == null) throw new Exception("No se encontró la información de la verificación de la solicitud");
                    if (VerificacionInfo.Paquetes == null) throw new Exception("No se encontraron los paquetes de la solicitud");
                    if (VerificacionInfo.Paquetes.Count == 0) throw new Exception("No se encontraron los paquetes de la solicitud");

                    // The PFX is written once for the whole loop, while a token is requested per
                    // package below.
                    FileNamePfX = GetOrCreatePFX();                    
                    /*****************************************************************************************/
                    string iPathDescarga = Path.Combine(PathDownload, SolicitudInfo.IdSolicitud);
                    if (!Directory.Exists(iPathDescarga)) Directory.CreateDirectory(iPathDescarga);
                    /*****************************************************************************************/
                    PeticionDescargaMasivaTerceros PeticionDescarga = null;
                    var service = new DescargaMasivaTercerosServiceClient();
                    // The foreach casts each IPaquete to CLS_PaqueteInfo. An item of another type
                    // throws at the loop head, outside the per-package try, so the outer catch
                    // ends the remaining downloads.
                    foreach (CLS_PaqueteInfo iPaquete in VerificacionInfo.Paquetes)
                    {
                        try
                        {
                            // A new token per package keeps long runs with many packages from
                            // reusing one token for every call.
                            string token = GetToken(FileNamePfX, PasswordPfx);
                            /*****************************************************************************************/
                            PeticionDescarga = new PeticionDescargaMasivaTerceros()
                            {
                                IdPaquete = iPaquete.IdPaquete
                                ,
                                RfcSolicitante = SolicitudInfo.RFCSolicitante
                                ,
                                Signature = SignatureDownloader(FileNamePfX, PasswordPfx)
                            };


                            // A fresh scope per package attaches that package's Authorization
                            // header to the one Descargar call made inside it. The client itself
                            // is shared across the loop.
                            using (new OperationContextScope(service.InnerChannel))
                            {
                                HttpRequestMessageProperty httpRequestProperty = new HttpRequestMessageProperty();
                                httpRequestProperty.Headers["Authorization"] = "WRAP access_token=\"" + token + "\"";
                                OperationContext.Current.OutgoingMessageProperties[HttpRequestMessageProperty.Name] = httpRequestProperty;



                                Stream ZipFileStream;
                                RespuestaDescargaMasivaTerceros TResult = service.Descargar(PeticionDescarga, out ZipFileStream);
                                // A using block around a null stream is legal. It ensures the
                                // stream is disposed even when one of the checks below throws.
                                using (ZipFileStream)
                                {
                                if (TResult == null) throw new Exception(string.Format("No se pudo obtener respuesta del IdPaquete {0}|{1}", iPaquete.IdPaquete,Environment.NewLine));
                                if (ZipFileStream == null) throw new Exception(string.Format("No se pudo obtener el archivo zip del IdPaquete {0}|{1}", iPaquete.IdPaquete,Environment.NewLine));
                                // Only CodEstatus "5000" is accepted. Any other code throws with
                                // the code and message, and no file is written for that package.
                                if (TResult.CodEstatus != "5000") throw new Exception(string.Format("No se pudo obtener el IdPaquete {0}.{3} CodEstatus:{1} {3} Mensaje:{2}| {3}", iPaquete.IdPaquete, TResult.CodEstatus, TResult.Mensaje, Environment.NewLine));
                                /*****************************************************************************************/
                                string iNameFile = string.Format("{0}.zip", iPaquete.IdPaquete);
                                // The path is joined with a backslash rather than Path.Combine.
                                // File.Create below replaces any zip already saved for the same
                                // package.
                                string iFilePath = string.Format(@"{0}\{1}", iPathDescarga, iNameFile);
                                using (FileStream outputFileStream = File.Create(iFilePath))
                                {
                                    // Copies the whole response stream into the file.
                                    ZipFileStream.CopyTo(outputFileStream);
                                }
                                /*****************************************************************************************/
                                _Result.Add(new CLS_DescargaInfo()
                                {
                                    CodEstatus = TResult.CodEstatus
                                    ,
                                    Mensaje = TResult.Mensaje
                                    ,
                                    IdPaquete = iPaquete.IdPaquete
                                    ,
                                    IdSolicitud = SolicitudInfo.IdSolicitud
                                    ,
                                    RFCSolicitante = SolicitudInfo.RFCSolicitante
                                    ,
                                    NombreZip = iNameFile
                                    ,
                                    RutaZip = iFilePath
                                });
                                }
                            }
                            // Pumps pending window messages between packages so the calling form
                            // stays responsive during a long synchronous loop.
                            Application.DoEvents();
                        }
                        catch (Exception ex)
                        {
                            // Messages are concatenated with no separator added here; each format
                            // string above ends with "|" and a newline, so two failures read as
                            // two lines.
                            ErrorMssgOutput = ErrorMssgOutput + ex.Message;
                        }
                    }
                }
                catch (Exception ex)
                {
                    ErrorMssgOutput = ErrorMssgOutput + ex.Message;
                }
                // This may be a partial list: compare its count with the verification's packages
                // to see which downloads failed.
                return _Result;
            }

            /// <summary>
            /// Downloads a single package supplied by the caller, into the same folder and file
            /// naming as DownloadFromSWSAT, without looking up the stored verification. On any
            /// failure it returns the empty CLS_DescargaInfo created below, not null, and appends
            /// the reason to ErrorMssgOutput.
            /// </summary>
            public static CLS_DescargaInfo DownloadFromSWSATOneByOne(ref CLS_SolicitudInfo SolicitudInfo, string PathDownload, ref string ErrorMssgOutput,ConnectorSATCore.EntityObjects.Interfaces.IPaquete iPaquete)
            {
                // This object is what the caller gets back when anything fails, because _Result is
                // replaced only after the zip has been written.
                CLS_DescargaInfo _Result = new CLS_DescargaInfo();
                try
                {
                    FileNamePfX = GetOrCreatePFX();
                    /*****************************************************************************************/
                    string iPathDescarga = Path.Combine(PathDownload, SolicitudInfo.IdSolicitud);
                    if (!Directory.Exists(iPathDescarga)) 
                        Directory.CreateDirectory(iPathDescarga);
                    /*****************************************************************************************/
                    PeticionDescargaMasivaTerceros PeticionDescarga = null;
                    var service = new DescargaMasivaTercerosServiceClient();
                   
                    // The inner catch covers the token, the service call and the file write. The
                    // outer catch covers PFX creation and folder creation. Both record failures
                    // the same way.
                    try
                    {
                        string token = GetToken(FileNamePfX, PasswordPfx);
                        /*****************************************************************************************/
                        PeticionDescarga = new PeticionDescargaMasivaTerceros()
                        {
                            IdPaquete = iPaquete.IdPaquete
                            ,
                            RfcSolicitante = SolicitudInfo.RFCSolicitante
                            ,
                            Signature = SignatureDownloader(FileNamePfX, PasswordPfx)
                        };

                        using (new OperationContextScope(service.InnerChannel))
                        {
                            HttpRequestMessageProperty httpRequestProperty = new HttpRequestMessageProperty();
                            httpRequestProperty.Headers["Authorization"] = "WRAP access_token=\"" + token + "\"";
                            OperationContext.Current.OutgoingMessageProperties[HttpRequestMessageProperty.Name] = httpRequestProperty;

                            Stream ZipFileStream;
                            RespuestaDescargaMasivaTerceros TResult = service.Descargar(PeticionDescarga, out ZipFileStream);
                            using (ZipFileStream)
                            {
                            if (TResult == null) throw new Exception(string.Format("No se pudo obtener respuesta del IdPaquete {0}|{1}", iPaquete.IdPaquete, Environment.NewLine));
                            if (ZipFileStream == null) throw new Exception(string.Format("No se pudo obtener el archivo zip del IdPaquete {0}|{1}", iPaquete.IdPaquete, Environment.NewLine));
                            // As in the loop version, a CodEstatus other than "5000" is treated as
                            // failure and nothing is written.
                            if (TResult.CodEstatus != "5000") throw new Exception(string.Format("No se pudo obtener el IdPaquete {0}.{3} CodEstatus:{1} {3} Mensaje:{2}| {3}", iPaquete.IdPaquete, TResult.CodEstatus, TResult.Mensaje, Environment.NewLine));
                            /*****************************************************************************************/
                            string iNameFile = string.Format("{0}.zip", iPaquete.IdPaquete);
                            string iFilePath = string.Format(@"{0}\{1}", iPathDescarga, iNameFile);
                            using (FileStream outputFileStream = File.Create(iFilePath))
                            {
                                ZipFileStream.CopyTo(outputFileStream);
                            }
                            /*****************************************************************************************/
                            _Result = new CLS_DescargaInfo()
                            {
                                CodEstatus = TResult.CodEstatus
                                ,
                                Mensaje = TResult.Mensaje
                                ,
                                IdPaquete = iPaquete.IdPaquete
                                ,
                                IdSolicitud = SolicitudInfo.IdSolicitud
                                ,
                                RFCSolicitante = SolicitudInfo.RFCSolicitante
                                ,
                                NombreZip = iNameFile
                                ,
                                RutaZip = iFilePath
                            };
                            }
                        }
                        // The same message pumping as in DownloadFromSWSAT, run once after the
                        // single package.
                        Application.DoEvents();
                    }
                    catch (Exception ex)
                    {
                        ErrorMssgOutput = ErrorMssgOutput + ex.Message;
                    }                    
                }
                catch (Exception ex)
                {
                    ErrorMssgOutput = ErrorMssgOutput + ex.Message;
                }
                return _Result;
            }

            /// <summary>
            /// Downloader-proxy copy of the signature builder, called once per package by both
            /// download methods. The PFX is reloaded from disk on each call.
            /// </summary>
            public static AuditaNET.Downloader.SignatureType SignatureDownloader(string path,  string password)
            {
                var certificate = new X509Certificate2(path, password, X509KeyStorageFlags.DefaultKeySet);
                var result = new AuditaNET.Downloader.SignatureType();

                result.SignedInfo = new AuditaNET.Downloader.SignedInfoType();
                result.SignedInfo.CanonicalizationMethod = new AuditaNET.Downloader.CanonicalizationMethodType();
                result.SignedInfo.CanonicalizationMethod.Algorithm = "Algorithm";
                result.SignedInfo.SignatureMethod = new AuditaNET.Downloader.SignatureMethodType();
                result.SignedInfo.SignatureMethod.Algorithm = "Algorithm";
                result.SignedInfo.Reference = new AuditaNET.Downloader.ReferenceType()
                {
                    DigestMethod = new AuditaNET.Downloader.DigestMethodType() { Algorithm = "Algorithm" },
                    DigestValue = certificate.GetCertHash()
                };
                result.SignatureValue = certificate.GetPublicKey();
                result.KeyInfo = new AuditaNET.Downloader.KeyInfoType()
                {
                    X509Data = new AuditaNET.Downloader.X509DataType()
                    {
                        X509IssuerSerial = new AuditaNET.Downloader.X509IssuerSerialType()
                        {
                            X509IssuerName = certificate.IssuerName.Name,
                            X509SerialNumber = certificate.GetSerialNumberString()
                        },
                        X509Certificate = certificate.RawData
                    }
                };
                return result;
            }
            #endregion

            #region "Autenticación"
            /// <summary>
            /// Authenticates with the PFX at FileName as the client certificate and returns the
            /// token that Autentica gives back. Exceptions are not caught here; they surface in the
            /// calling method's catch.
            /// </summary>
            public static string GetToken(string FileName, string Pass)
            {
                var service = new AutenticacionClient();
                // This sets a process-wide callback on ServicePointManager. From this point on,
                // every HttpWebRequest in the process, including the raw POST in BuildRequestPOST,
                // accepts a server certificate only when there are no SSL policy errors.
                ServicePointManager.ServerCertificateValidationCallback = (s, serverCertificate, chain, sslPolicyErrors) => sslPolicyErrors == SslPolicyErrors.None;
                var certificate = new X509Certificate2(FileName, Pass, X509KeyStorageFlags.DefaultKeySet);
                service.ClientCredentials.ClientCertificate.Certificate = certificate;
                // The returned string is used as is by the callers, inside WRAP
                // access_token="...".
                return service.Autentica();
            }
            #endregion

            #region Métodos auxiliares
            /// <summary>
            /// Gets a PFX from CLS_FIEL_BAL, saves it to disk, stores its password in the static
            /// PasswordPfx and returns its file path. Every workflow method calls this before
            /// GetToken or a Signature* builder, because those load the certificate from that path
            /// with that password. Errors are rethrown with a "GetOrCreatePFX: " prefix, so a
            /// caller's message reads like "SendRequestWSSAT:GetOrCreatePFX: ...".
            /// </summary>
            public static string GetOrCreatePFX()
            {
                try
                {
                    ConnectorSATCore.EntityObjects.CLS_FIEL_Info.PFX _PFX = new CLS_FIEL_BAL("").GetPfx();
                    // The null check turns a missing PFX into a readable message that asks the
                    // user to check the FIEL files and password.
                    if (_PFX == null) throw new Exception("No fue posible generar el PFX. Favor de revisar sus archivos de fiel, y que la contraseña sea correcta.");
                    // Saving comes before the path is returned because X509Certificate2 in
                    // GetToken and the signature builders loads the certificate from the file, not
                    // from memory.
                    _PFX.SaveToDisk();
                    PasswordPfx = _PFX.Password;
                    return _PFX.PfxFilePath;
                }
                catch (Exception ex)
                {
                    throw new Exception(string.Format("GetOrCreatePFX: {0}", ex.Message));
                }
            }

            /// <summary>
            /// Builds PKCS#12 bytes from certificate bytes and an encrypted private key, protecting
            /// the result with keyPass. The key is decrypted with keyPass, and the store holds that
            /// key with a one-certificate chain. The output is converted to definite-length
            /// encoding, the form that X509Certificate2 can load. Any failure, such as a wrong
            /// password, unreadable bytes or a null keyPass, returns null.
            /// </summary>
            public static byte[] CerKey2Pfx(byte[] DataCer, byte[] DataKey, string keyPass)
            {
                try
                {
                    byte[] DataPfx = null;

                    X509Certificate2 certificate = new X509Certificate2(DataCer);

                    var store = new Pkcs12Store();
                    // DecryptKey expects an encrypted PKCS#8 private key and uses keyPass both to
                    // decrypt it here and, below, to protect the store.
                    AsymmetricKeyParameter keys = PrivateKeyFactory.DecryptKey(keyPass.ToCharArray(), new MemoryStream(DataKey));

                    Org.BouncyCastle.X509.X509Certificate certEntry = new Org.BouncyCastle.X509.X509Certificate(Org.BouncyCastle.Security.DotNetUtilities.FromX509Certificate(certificate).CertificateStructure);
                    // The chain holds only the certificate itself; no issuer certificates are
                    // added.
                    X509CertificateEntry[] chain = new X509CertificateEntry[] { new X509CertificateEntry(certEntry) };

                    store.SetKeyEntry("", new AsymmetricKeyEntry(keys), chain);
                    using (var ms = new MemoryStream())
                    {
                        // SecureRandom supplies the random salts for the password-based encryption
                        // of the store.
                        store.Save(ms, keyPass.ToCharArray(), new SecureRandom());
                        DataPfx = ms.ToArray();
                    }
                    // The store saves in indefinite-length form; ConvertToDefiniteLength
                    // re-encodes it with definite lengths under the same password.
                    return (Org.BouncyCastle.Pkcs.Pkcs12Utilities.ConvertToDefiniteLength(DataPfx, keyPass.ToCharArray()));

                }
                catch (Exception ex)
                {
                    return null;
                }
            }

            /// <summary>
            /// Builds a window title as "&lt;text&gt;|[&lt;code&gt;]", so "Ventas" and "12" give
            /// "Ventas|[12]". If a top-level window with exactly that title exists, it is brought
            /// to the front and shown, and an empty string is returned to mean "already open".
            /// Otherwise the title is returned for a new form to use. The lookup does not use p, so
            /// the loop only decides whether a check happens at all. With no process named
            /// "Auditanet", the title is always returned.
            /// </summary>
            public string CreateTagForm(string _TextForm, string code)
            {
                /**********************************/
                string _TextFormT = string.Format("{0}|[{1}]", _TextForm, code);

                /**********************************/
                Process[] localByName = Process.GetProcessesByName("Auditanet");
                foreach (Process p in localByName)
                {
                    var handle = FindWindow(null, _TextFormT);
                    if (handle != 0)
                    {
                        // Any exception from the activation calls is ignored, and an empty string
                        // is still returned.
                        try { SetForegroundWindow(handle); ShowWindow(new IntPtr(handle), 9); }
                        catch { }
                        return string.Empty;
                    }
                }
                // The caller gets a non-empty result only when no matching window was found.
                return _TextFormT;
            }
            #endregion
            #endregion

        }
    }
