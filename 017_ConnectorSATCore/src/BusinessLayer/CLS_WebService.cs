using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using System.Net;
using System.Xml.Linq;

namespace ConnectorSATCore.BusinessLayer
{
    public class CLS_WebService
    {

        /// <summary>
        /// Construtor para la clase de SOAP
        /// </summary>
        public CLS_WebService()
        {
        }

        /// <summary>
        /// Clase para manejar y consumir servicios SOAP
        /// </summary>
        public class SOAP
        {

            /// <summary>
            /// Tipo de versiones de SOAP para consumir
            /// </summary>
            public enum eSoapVersion
            {
                Soap11,
                Soap12
            }

            /// <summary>
            /// With CustomSoapRequestString set, the header and body fields are ignored; with
            /// CustomHttpRequest set, UserAgent, SoapAction and the content headers are not
            /// applied.
            /// </summary>
            public class WsRequestInfo
            {
                /// <summary>
                /// Accion a consumir por SOAP
                /// </summary>
                public string SoapAction { get; set; }
                /// <summary>
                /// Nombre de la cabecera
                /// </summary>
                public string HeaderName { get; set; }
                /// <summary>
                /// Parámetros qe contiene la cabecera
                /// </summary>
                public Dictionary<string, string> HeaderParams { get; set; }
                /// <summary>
                /// Nombre del método a consumir
                /// </summary>
                public string MethodName { get; set; }
                /// <summary>
                /// Parámetros que contiene el cuerpo del mensaje SOAP
                /// </summary>
                public Dictionary<string, string> Params { get; set; }
                /// <summary>
                /// Codificar parámetros tipo URL
                /// </summary>
                public bool Encode { get; set; }
                /// <summary>
                /// Nombre del UserAgent
                /// </summary>
                public string UserAgent { get; set; }
                /// <summary>
                /// Petición HttpWebRequest personalizada
                /// </summary>
                public HttpWebRequest CustomHttpRequest { get; set; }
                /// <summary>
                /// String de la petición SOAP personalizada
                /// </summary>
                public string CustomSoapRequestString { get; set; }
            }

            /// <summary>
            /// On a WebException with no response, only RequestString and ResponseExceptionInfo are
            /// filled and StatusCode stays at its default.
            /// </summary>
            public class WsResponseInfo
            {
                /// <summary>
                /// Estado de la respuesta del http
                /// </summary>
                public HttpStatusCode StatusCode { get; set; }
                /// <summary>
                /// Respuesta en formato de string del servidor
                /// </summary>
                public string ResponseString { get; set; }
                /// <summary>
                /// Respuesta en formato de XDocument del servidor
                /// </summary>
                public XDocument ResponseXml { get; set; }
                /// <summary>
                /// Última petición en formato de string
                /// </summary>
                public string RequestString { get; set; }
                /// <summary>
                /// Ultima petición en formato de XDocument
                /// </summary>
                public XDocument RequestXml { get; set; }
                /// <summary>
                /// Respuesta del servidor en caso de tener excepción o algún error
                /// </summary>
                public WsResponseExceptionInfo ResponseExceptionInfo { get; set; }
            }

            public class WsResponseExceptionInfo
            {
                public WebExceptionStatus Status { get; set; }
                public string Message { get; set; }
            }

            /// <summary>
            /// Datos para el armado de cabeceras SOAP
            /// </summary>
            public const string DefaultNameSpace = "http://tempuri.org/";

            /// <summary>
            /// Version del SOAP que consumira la aplicacion
            /// </summary>
            public eSoapVersion SoapVersion
            {
                // Fixed by the constructor; defaults to SOAP 1.1.
                get { return m_SoapVersion; }
            }
            /// <summary>
            /// Url del web service
            /// </summary>
            public string Url
            {
                get { return m_Url; }
            }

            /// <summary>
            /// XMLNS del web service
            /// </summary>
            public string Xmlns
            {
                // May gain a trailing "/" the first time a SOAP 1.1 call is made without a
                // SoapAction.
                get { return m_Xmlns; }
            }

            /// <summary>
            /// Contiene la version de SOAP que se utilizara en la petición
            /// </summary>
            private eSoapVersion m_SoapVersion = eSoapVersion.Soap11;

            /// <summary>
            /// Url del web service
            /// </summary>
            private string m_Url;

            /// <summary>
            /// XMLNS del web service
            /// </summary>
            private string m_Xmlns = DefaultNameSpace;


            public SOAP(string url)
            {
                m_Url = url;
            }

            /// <summary>
            /// A null or blank namespace keeps DefaultNameSpace.
            /// </summary>
            public SOAP(string url, string Xmlns)
            {
                m_Url = url;
                if (!string.IsNullOrWhiteSpace(Xmlns))
                {
                    m_Xmlns = Xmlns;
                }
            }

            public SOAP(string url, eSoapVersion SoapVersion)
            {
                m_Url = url;
                m_SoapVersion = SoapVersion;
            }

            public SOAP(string url, string Xmlns, eSoapVersion SoapVersion)
            {
                m_Url = url;
                m_SoapVersion = SoapVersion;
                if (!string.IsNullOrWhiteSpace(Xmlns))
                {
                    m_Xmlns = Xmlns;
                }
            }

            /// <summary>
            /// Manda llamar un metodo de un servicio web
            /// </summary>
            /// <param name="RequestInfo">Datos de la petición SOAP</param>
            /// <returns>Devuelve la respuesta del servidor en un xml</returns>
            public WsResponseInfo Invoke(WsRequestInfo RequestInfo)
            {

                string RequestString = null;
                HttpWebResponse ServerResponse = null;
                WsResponseInfo soap_response_info = null;

                try
                {
                    //Preparar la cadena SOAP o tomarla
                    if (RequestInfo == null)
                        throw new Exception("No se recibió el parámetro correcto <RequestInfo>.");

                    //Verificar si hubo un error y en los parámetros no se incluyó el nombre del método.
                    if (string.IsNullOrWhiteSpace(RequestInfo.MethodName))
                        throw new Exception("No se recibió el nombre del método a consumir.");

                    RequestString = RequestInfo.CustomSoapRequestString;

                    //Si no hay una cadena SOAP personalizada para usar entonces se genera la cadena a partir de los parámetros.
                    if (string.IsNullOrWhiteSpace(RequestString))
                    {
                        RequestString = GetRequestString(m_SoapVersion, RequestInfo.HeaderName, RequestInfo.HeaderParams, RequestInfo.MethodName, RequestInfo.Params, RequestInfo.Encode);
                    }
                    //De lo contrario se revisa la cadena entregada y se le pone la cabecera si así lo requiere.
                    else
                    {

                        // Parsing here makes a malformed custom string fail before anything is
                        // sent.
                        var RequestXml = XDocument.Parse(RequestString);

                        // The string is rebuilt from the parsed document, so it starts with a
                        // newline and the request goes out re-serialized, not byte for byte as
                        // given.
                        RequestString = null;

                        // The declaration is only added back when its text is blank, so a normal
                        // declaration is dropped from the rebuilt string.
                        if (RequestXml.Declaration != null && string.IsNullOrWhiteSpace(RequestXml.Declaration.ToString()))
                        {
                            RequestString = RequestString + "\n" + RequestXml.Declaration;
                        }

                        RequestString = RequestString + "\n" + RequestXml.ToString();
                    }

                    //Preparar la petición por medio http o tomarla
                    HttpWebRequest http_request = RequestInfo.CustomHttpRequest;

                    if (http_request == null)
                    {
                        http_request = (HttpWebRequest)HttpWebRequest.Create(Url);
                        // A fixed agent name is used when none is given.
                        http_request.UserAgent = (string.IsNullOrWhiteSpace(RequestInfo.UserAgent) ? "RalleNia" : RequestInfo.UserAgent);
                        http_request.Method = "POST";

                        switch (m_SoapVersion)
                        {
                            case eSoapVersion.Soap11:
                                if (RequestInfo.SoapAction == null)
                                {
                                    // Changes the instance namespace itself, so later calls and
                                    // later-built request bodies see the added "/".
                                    if (!Xmlns.Last().Equals('/')) { m_Xmlns += "/"; }
                                    http_request.Headers.Add("SOAPAction", string.Format("{0}{1}", Xmlns.Trim(), RequestInfo.MethodName.Trim()));
                                }
                                else
                                {
                                    http_request.Headers.Add("SOAPAction", RequestInfo.SoapAction.Trim());
                                }

                                http_request.ContentType = "text/xml;charset=utf-8";
                                http_request.Accept = "text/xml";
                                break;
                            // SOAP 1.2 sends no SOAPAction header; SoapAction is not used in this
                            // case.
                            case eSoapVersion.Soap12:
                                http_request.ContentType = "application/soap+xml;charset=utf-8";
                                http_request.Accept = "application/soap+xml";
                                break;
                        }
                    }

                    //Enviar la petición al servidor.
                    using (Stream stream = http_request.GetRequestStream())
                    {
                        // Disposing the writer flushes it and closes the request stream, which
                        // must happen before GetResponse.
                        using (StreamWriter streamWriter = new StreamWriter(stream))
                        {
                            streamWriter.Write(RequestString.ToString());
                        }
                    }

                    //Recibir la respuesta del servidor.
                    ServerResponse = (HttpWebResponse)http_request.GetResponse();
                }
                catch (WebException e)
                {
                    soap_response_info = new WsResponseInfo();

                    // If the failure came before a request string existed, this line throws a
                    // NullReferenceException in place of the WebException.
                    soap_response_info.RequestString = RequestString.ToString();
                    soap_response_info.ResponseExceptionInfo = new WsResponseExceptionInfo();
                    soap_response_info.ResponseExceptionInfo.Status = e.Status;

                    if (e.InnerException != null && !string.IsNullOrWhiteSpace(e.InnerException.Message))
                    {
                        soap_response_info.ResponseExceptionInfo.Message = e.InnerException.Message;
                    }
                    else
                    {
                        soap_response_info.ResponseExceptionInfo.Message = e.Message;
                    }

                    // May be null when no response arrived, e.g. on a name-resolution or
                    // connection failure.
                    ServerResponse = (HttpWebResponse)e.Response;
                }
                catch (Exception ex)
                {
                    // Any other error, including the argument checks above, is rethrown with only
                    // its message; the original exception and stack are lost.
                    throw new Exception(string.Format("Invoke: {0}", ex.Message));
                }
                finally
                {
                    // Runs after both success and WebException, so an error reply body from the
                    // server is still read.
                    if (ServerResponse != null)
                    {
                        //Recibir el flujo de la respuesta en formato String y XML.
                        using (StreamReader ResponseReader = new StreamReader(ServerResponse.GetResponseStream()))
                        {
                            if (soap_response_info == null)
                                soap_response_info = new WsResponseInfo();

                            soap_response_info.StatusCode = ServerResponse.StatusCode;
                            soap_response_info.RequestString = RequestString.ToString();
                            // Parsed outside the inner try, so a request string that is not XML
                            // makes this throw out of finally.
                            soap_response_info.RequestXml = XDocument.Parse(RequestString.ToString());
                            string RawResponseString = ResponseReader.ReadToEnd();
                            soap_response_info.ResponseString = RawResponseString;

                            try
                            {
                                // The reply is re-serialized after a successful parse, so
                                // ResponseString shows the formatted document rather than the raw
                                // bytes.
                                soap_response_info.ResponseXml = XDocument.Parse(soap_response_info.ResponseString);

                                soap_response_info.ResponseString = string.Empty;

                                // Unlike the request above, a non-blank declaration is kept on its own line.
                                if (soap_response_info.ResponseXml.Declaration != null && !string.IsNullOrWhiteSpace(soap_response_info.ResponseXml.Declaration.ToString()))
                                {
                                    soap_response_info.ResponseString = string.Format("{0}\n", soap_response_info.ResponseXml.Declaration.ToString());
                                }

                                soap_response_info.ResponseString = soap_response_info.ResponseString + soap_response_info.ResponseXml.ToString();
                            }
                            catch (Exception)
                            {
                                // A reply that is not XML leaves the XML null and keeps the raw
                                // body as the text.
                                soap_response_info.ResponseXml = null;
                                soap_response_info.ResponseString = RawResponseString;
                            }
                        }

                        ServerResponse.Dispose();
                    }
                }

                // Null when a non-web error had no response, which only happens if no exception
                // was rethrown.
                return soap_response_info;
            }

            /// <summary>
            /// Obtiene la cadena con formato SOAP
            /// </summary>
            /// <param name="SoapVersion">Version del protocolo SOAP</param>
            /// <param name="MethodName">Nombre del método SOAP</param>
            /// <returns>String con formato SOAP</returns>
            public string GetRequestString(eSoapVersion SoapVersion, string MethodName)
            {
                // Values are encoded by default in these shorter forms.
                return GetRequestString(SoapVersion, MethodName, null, true);
            }

            /// <summary>
            /// Obtiene la cadena con formato SOAP
            /// </summary>
            /// <param name="SoapVersion">Version del protocolo SOAP</param>
            /// <param name="MethodName">Nombre del método SOAP</param>
            /// <param name="Params">Parámetros required por el método SOAP</param>
            /// <returns>String con formato SOAP</returns>
            public string GetRequestString(eSoapVersion SoapVersion, string MethodName, Dictionary<string, string> Params)
            {
                return GetRequestString(SoapVersion, MethodName, Params, true);
            }

            /// <summary>
            /// Obtiene la cadena con formato SOAP
            /// </summary>
            /// <param name="SoapVersion">Version del protocolo SOAP</param>
            /// <param name="MethodName">Nombre del método SOAP</param>
            /// <param name="BodyParams">Parámetros required por el método SOAP</param>
            /// <param name="Encode">Indica si los valores se codifican</param>
            /// <returns>String con formato SOAP</returns>
            public string GetRequestString(eSoapVersion SoapVersion, string MethodName, Dictionary<string, string> BodyParams, bool Encode)
            {
                // No header name and no header parameters, so the template has no Header element.
                return GetRequestString(SoapVersion, string.Empty, null, MethodName, BodyParams, Encode);
            }

            /// <summary>
            /// Obtiene la cadena con formato SOAP
            /// </summary>
            /// <param name="SoapVersion">Version del protocolo SOAP</param>
            /// <param name="HeaderName">Nombre de la cabecera SOAP</param>
            /// <param name="HeaderParams">Parámetros requeridos para las cabeceras SOAP</param>
            /// <param name="MethodName">Nombre del método SOAP</param>
            /// <param name="BodyParams">Parámetros required por el método SOAP</param>
            /// <param name="Encode">Indica si los valores se codifican</param>
            /// <returns>String con formato SOAP</returns>
            public string GetRequestString(eSoapVersion SoapVersion, string HeaderName, Dictionary<string, string> HeaderParams, string MethodName, Dictionary<string, string> BodyParams, bool Encode)
            {
                XDocument RequestXml = GetRequestXml(SoapVersion, HeaderName, HeaderParams, MethodName, BodyParams, Encode);

                string RequestString = string.Empty;

                // Unlike in Invoke, a non-blank declaration is written on its own line before the
                // envelope.
                if (RequestXml.Declaration != null && !string.IsNullOrWhiteSpace(RequestXml.Declaration.ToString()))
                {
                    RequestString = RequestXml.Declaration.ToString() + "\n";
                }

                RequestString += RequestXml.ToString();

                return RequestString;
            }

            /// <summary>
            /// Obtiene el XML de la petición SOAP
            /// </summary>
            /// <param name="SoapVersion">Version del protocolo SOAP</param>
            /// <param name="MethodName">Nombre del método SOAP</param>
            /// <returns>XML de la petición SOAP</returns>
            public XDocument GetRequestXml(eSoapVersion SoapVersion, string MethodName)
            {
                return GetRequestXml(SoapVersion, MethodName, null, true);
            }

            /// <summary>
            /// Obtiene el XML de la petición SOAP
            /// </summary>
            /// <param name="SoapVersion">Version del protocolo SOAP</param>
            /// <param name="MethodName">Nombre del método SOAP</param>
            /// <param name="Params">Parámetros required por el método SOAP en el formato nombre,valor;</param>
            /// <returns>XML de la petición SOAP</returns>
            public XDocument GetRequestXml(eSoapVersion SoapVersion, string MethodName, Dictionary<string, string> Params)
            {
                return GetRequestXml(SoapVersion, MethodName, Params, true);
            }

            /// <summary>
            /// Obtiene el XML de la petición SOAP
            /// </summary>
            /// <param name="SoapVersion">Version del protocolo SOAP</param>
            /// <param name="MethodName">Nombre del método SOAP</param>
            /// <param name="Params">Parámetros required por el método SOAP en el formato nombre,valor;</param>
            /// <param name="Encode">Indica si los valores se codifican</param>
            /// <returns>XML de la petición SOAP</returns>
            public XDocument GetRequestXml(eSoapVersion SoapVersion, string MethodName, Dictionary<string, string> Params, bool Encode)
            {
                return GetRequestXml(SoapVersion, string.Empty, null, MethodName, Params, Encode);
            }

            /// <summary>
            /// Obtiene el XML de la petición SOAP
            /// </summary>
            /// <param name="SoapVersion">Version del protocolo SOAP</param>
            /// <param name="HeaderName">Nombre de la cabecera SOAP</param>
            /// <param name="HeaderParams">Parámetros requeridos para las cabeceras SOAP en el formato nombre,valor;</param>
            /// <param name="MethodName">Nombre del método SOAP</param>
            /// <param name="BodyParams">Parámetros required por el método SOAP en el formato nombre,valor;</param>
            /// <param name="Encode">Indica si los valores se codifican</param>
            /// <returns>XML de la petición SOAP</returns>
            public XDocument GetRequestXml(eSoapVersion SoapVersion, string HeaderName, Dictionary<string, string> HeaderParams, string MethodName, Dictionary<string, string> BodyParams, bool Encode)
            {
                try
                {
                    // The header is included only when a name and at least one parameter are both
                    // present.
                    string SoapRequestTemplate = GetSoapRequestTemplate(SoapVersion, !string.IsNullOrWhiteSpace(HeaderName) && HeaderParams != null && HeaderParams.Count > 0);

                    // Plain text replacement over the whole template: a header name, method name
                    // or parameter text containing one of the placeholder words would be replaced
                    // too.
                    SoapRequestTemplate = SoapRequestTemplate.Replace("NAME_SPACE", Xmlns.Trim());
                    // When no header is used the HEADER placeholders are absent and these
                    // replacements change nothing.
                    SoapRequestTemplate = SoapRequestTemplate.Replace("HEADER_NAME", HeaderName);
                    SoapRequestTemplate = SoapRequestTemplate.Replace("HEADER_CONTENT", GetParamsString(HeaderParams, Encode));
                    SoapRequestTemplate = SoapRequestTemplate.Replace("METHOD_NAME", MethodName.Trim());
                    SoapRequestTemplate = SoapRequestTemplate.Replace("BODY_CONTENT", GetParamsString(BodyParams, Encode));

                    // Fails when the substituted text is not well-formed XML, e.g. an unencoded
                    // "<" in a value.
                    return XDocument.Parse(SoapRequestTemplate);
                }
                catch (Exception e)
                {
                    // Only the message is kept; the inner exception is not attached.
                    throw new Exception(string.Format("GetRequestXml: {0}", e.Message));
                }
            }

            /// <summary>
            /// Obtiene la cadena de parámetros en formato XML
            /// </summary>
            /// <param name="Params">Parámetros</param>
            /// <param name="Encode">Indica si los valores se codifican</param>
            /// <returns>Cadena de parámetros en formato XML</returns>
            public static string GetParamsString(Dictionary<string, string> Params, bool Encode)
            {
                // Parameters are written in dictionary enumeration order, each as a plain element
                // with no namespace prefix.
                try
                {
                    string ParamsString = string.Empty;

                    if (Params != null && Params.Count > 0)
                    {
                        foreach (KeyValuePair<string, string> Param in Params)
                        {
                            if (Encode)
                            {
                                // URL encoding turns spaces into "+" and "&" into "%26", so "a
                                // b&c" is sent as "a+b%26c"; the receiving side sees the encoded
                                // text, not XML escapes.
                                ParamsString += string.Format("<{0}>{1}</{0}>", WebUtility.UrlEncode(Param.Key.Trim()), WebUtility.UrlEncode(Param.Value.Trim()));
                            }
                            else
                            {
                                // Without encoding, keys and values go in raw and must already be
                                // valid XML names and text.
                                ParamsString += string.Format("<{0}>{1}</{0}>", Param.Key.Trim(), Param.Value.Trim());
                            }
                        }
                    }

                    return ParamsString;
                }
                catch (Exception e)
                {
                    // A null key or value surfaces here as a wrapped NullReferenceException
                    // message.
                    throw new Exception(string.Format("GetParamsString: {0}", e.Message));
                }
            }

            /// <summary>
            /// Obtiene la cadena con la plantilla de la petición SOAP
            /// </summary>
            /// <param name="SoapVersion">Versión de la petición SOAP</param>
            /// <param name="UseHeader">Indica si se incluye la cabecera SOAP</param>
            /// <returns>Plantilla de la petición SOAP</returns>
            public static string GetSoapRequestTemplate(eSoapVersion SoapVersion, bool UseHeader)
            {
                try
                {
                    StringBuilder SoapRequestTemplate = new StringBuilder();
                    // Attribute values in the template are written in double quotes.
                    SoapRequestTemplate.AppendLine("<?xml version=\"1.0\" encoding=\"utf-8\"?>");

                    // Placeholders NAME_SPACE, HEADER_NAME, HEADER_CONTENT, METHOD_NAME and
                    // BODY_CONTENT are filled in by GetRequestXml.
                    switch (SoapVersion)
                    {
                        case eSoapVersion.Soap11:
                            SoapRequestTemplate.AppendLine("<soap:Envelope xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\">");

                            if (UseHeader)
                            {
                                SoapRequestTemplate.AppendLine("    <soap:Header>");
                                SoapRequestTemplate.AppendLine("        <HEADER_NAME xmlns=\"NAME_SPACE\">");
                                SoapRequestTemplate.AppendLine("            HEADER_CONTENT");
                                SoapRequestTemplate.AppendLine("        </HEADER_NAME>");
                                SoapRequestTemplate.AppendLine("    </soap:Header>");
                            }

                            SoapRequestTemplate.AppendLine("    <soap:Body>");
                            SoapRequestTemplate.AppendLine("        <METHOD_NAME xmlns=\"NAME_SPACE\">");
                            SoapRequestTemplate.AppendLine("            BODY_CONTENT");
                            SoapRequestTemplate.AppendLine("        </METHOD_NAME>");
                            SoapRequestTemplate.AppendLine("    </soap:Body>");
                            SoapRequestTemplate.AppendLine("</soap:Envelope>");
                            break;
                        case eSoapVersion.Soap12:
                            SoapRequestTemplate.AppendLine("<soap12:Envelope xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:soap12=\"http://www.w3.org/2003/05/soap-envelope\">");

                            if (UseHeader)
                            {
                                SoapRequestTemplate.AppendLine("    <soap12:Header>");
                                SoapRequestTemplate.AppendLine("        <HEADER_NAME xmlns=\"NAME_SPACE\">");
                                SoapRequestTemplate.AppendLine("            HEADER_CONTENT");
                                SoapRequestTemplate.AppendLine("        </HEADER_NAME>");
                                SoapRequestTemplate.AppendLine("    </soap12:Header>");
                            }

                            SoapRequestTemplate.AppendLine("    <soap12:Body>");
                            SoapRequestTemplate.AppendLine("        <METHOD_NAME xmlns=\"NAME_SPACE\">");
                            SoapRequestTemplate.AppendLine("            BODY_CONTENT");
                            SoapRequestTemplate.AppendLine("        </METHOD_NAME>");
                            SoapRequestTemplate.AppendLine("    </soap12:Body>");
                            SoapRequestTemplate.AppendLine("</soap12:Envelope>");
                            break;
                        default:
                            // Reachable only through an eSoapVersion value cast from an integer
                            // outside the two defined members.
                            throw new Exception("Versión SOAP no válida.");
                    }

                    return SoapRequestTemplate.ToString();
                }
                catch (Exception e)
                {
                    throw new Exception(string.Format("GetSoapRequestTemplate: {0}", e.Message));
                }
            }
        }
    }
}
