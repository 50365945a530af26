using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Text;
using System.Threading;
using System.Xml;

namespace ConnectorSATCore.Tests
{
    /// <summary>
    /// Test helper: the SAT bulk-download service on 127.0.0.1. It checks the signature of every
    /// request against the certificate it carries, checks the token, records the request
    /// attributes and answers from what the test set.
    /// </summary>
    internal sealed class FakeSatService : IDisposable
    {
        private const string Token = "TOKEN-PRUEBA";
        private readonly HttpListener _listener = new HttpListener();
        private readonly Thread _thread;

        public string Url { get; }
        public List<string> Errors { get; } = new List<string>();
        public Dictionary<string, XmlElement> Requests { get; } = new Dictionary<string, XmlElement>();
        public bool FailSolicitud { get; set; }
        public byte[] Package { get; set; } = Encoding.ASCII.GetBytes("PK-zip-de-prueba");

        public FakeSatService()
        {
            var socket = new TcpListener(IPAddress.Loopback, 0);
            socket.Start();
            int port = ((IPEndPoint)socket.LocalEndpoint).Port;
            socket.Stop();
            Url = "http://127.0.0.1:" + port + "/";
            _listener.Prefixes.Add(Url);
            _listener.Start();
            _thread = new Thread(Serve) { IsBackground = true };
            _thread.Start();
        }

        /// <summary>
        /// A config file that points the four contracts at this service.
        /// </summary>
        public string WriteConfig(string folder)
        {
            string path = Path.Combine(folder, "sat.config");
            string endpoints = string.Concat(new[] { "IAutenticacion", "ISolicitaDescargaService", "IVerificaSolicitudDescargaService", "IDescargaMasivaTercerosService" }
                .Select(x => "<endpoint address=\"" + Url + x + "\" binding=\"basicHttpBinding\" contract=\"" + x + "\" />"));
            File.WriteAllText(path, "<configuration><system.serviceModel><client>" + endpoints + "</client></system.serviceModel></configuration>");
            return path;
        }

        private void Serve()
        {
            while (_listener.IsListening)
            {
                HttpListenerContext context;
                try { context = _listener.GetContext(); } catch { return; }
                string body = new StreamReader(context.Request.InputStream, Encoding.UTF8).ReadToEnd();
                string action = context.Request.Headers["SOAPAction"] ?? string.Empty;
                int status = 200;
                string answer;
                try
                {
                    var doc = new XmlDocument { PreserveWhitespace = true };
                    doc.LoadXml(body);
                    if (action.EndsWith("/Autentica"))
                    {
                        CheckAuthentication(doc);
                        answer = "<AutenticaResponse xmlns=\"http://DescargaMasivaTerceros.gob.mx\"><AutenticaResult>" + Token + "</AutenticaResult></AutenticaResponse>";
                    }
                    else
                    {
                        if (context.Request.Headers["Authorization"] != "WRAP access_token=\"" + Token + "\"")
                            throw new Exception("token");
                        XmlElement request = CheckSignedRequest(doc);
                        string name = action.Substring(action.LastIndexOf('/') + 1);
                        Requests[name] = request;
                        if (name == "SolicitaDescarga" && FailSolicitud)
                        {
                            status = 500;
                            answer = "<s:Fault><faultcode>s:Client</faultcode><faultstring>Certificado revocado o caduco</faultstring></s:Fault>";
                        }
                        else if (name == "SolicitaDescarga")
                            answer = "<SolicitaDescargaResponse xmlns=\"http://DescargaMasivaTerceros.sat.gob.mx\"><SolicitaDescargaResult IdSolicitud=\"4e80345d-917f-40bb-a98f-4a73939343c5\" CodEstatus=\"5000\" Mensaje=\"Solicitud Aceptada\"/></SolicitaDescargaResponse>";
                        else if (name == "VerificaSolicitudDescarga")
                            answer = "<VerificaSolicitudDescargaResponse xmlns=\"http://DescargaMasivaTerceros.sat.gob.mx\"><VerificaSolicitudDescargaResult CodEstatus=\"5000\" EstadoSolicitud=\"3\" CodigoEstadoSolicitud=\"5000\" NumeroCFDIs=\"12\" Mensaje=\"Solicitud Aceptada\">" +
                                "<IdsPaquetes>4E80345D-917F-40BB-A98F-4A73939343C5_01</IdsPaquetes><IdsPaquetes>4E80345D-917F-40BB-A98F-4A73939343C5_02</IdsPaquetes></VerificaSolicitudDescargaResult></VerificaSolicitudDescargaResponse>";
                        else
                            answer = "<RespuestaDescargaMasivaTercerosSalida xmlns=\"http://DescargaMasivaTerceros.sat.gob.mx\">" +
                                (Package == null ? "" : "<Paquete>" + Convert.ToBase64String(Package) + "</Paquete>") + "</RespuestaDescargaMasivaTercerosSalida>";
                    }
                }
                catch (Exception ex)
                {
                    lock (Errors) Errors.Add(action + ": " + ex.Message);
                    status = 500;
                    answer = "<s:Fault><faultcode>s:Client</faultcode><faultstring>" + ex.Message + "</faultstring></s:Fault>";
                }
                string header = action.EndsWith("/Descargar")
                    ? "<s:Header><h:respuesta CodEstatus=\"" + (Package == null ? "5007" : "5000") + "\" Mensaje=\"" + (Package == null ? "No existe el paquete solicitado" : "Solicitud Aceptada") + "\" xmlns:h=\"http://DescargaMasivaTerceros.sat.gob.mx\"/></s:Header>"
                    : string.Empty;
                byte[] bytes = Encoding.UTF8.GetBytes("<s:Envelope xmlns:s=\"http://schemas.xmlsoap.org/soap/envelope/\">" + header + "<s:Body>" + answer + "</s:Body></s:Envelope>");
                context.Response.StatusCode = status;
                context.Response.ContentType = "text/xml; charset=utf-8";
                context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                context.Response.Close();
            }
        }

        private static void CheckAuthentication(XmlDocument doc)
        {
            var token = (XmlElement)doc.GetElementsByTagName("BinarySecurityToken", "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd")[0];
            var certificate = new X509Certificate2(Convert.FromBase64String(token.InnerText));
            var signed = new WsuSignedXml(doc);
            signed.LoadXml((XmlElement)doc.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
            if (!signed.CheckSignature(certificate, true))
                throw new Exception("firma de autenticación inválida");
        }

        private static XmlElement CheckSignedRequest(XmlDocument envelope)
        {
            var body = (XmlElement)envelope.GetElementsByTagName("Body", "http://schemas.xmlsoap.org/soap/envelope/")[0];
            var operation = body.ChildNodes.OfType<XmlElement>().First();
            var doc = new XmlDocument { PreserveWhitespace = true };
            doc.LoadXml(operation.OuterXml);
            var signature = (XmlElement)doc.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0];
            var certificate = new X509Certificate2(Convert.FromBase64String(signature.GetElementsByTagName("X509Certificate", SignedXml.XmlDsigNamespaceUrl)[0].InnerText));
            var signed = new SignedXml(doc);
            signed.LoadXml(signature);
            if (!signed.CheckSignature(certificate, true))
                throw new Exception("firma de la petición inválida");
            return (XmlElement)doc.DocumentElement.FirstChild;
        }

        private class WsuSignedXml : SignedXml
        {
            public WsuSignedXml(XmlDocument document) : base(document) { }

            public override XmlElement GetIdElement(XmlDocument document, string idValue)
            {
                return base.GetIdElement(document, idValue)
                    ?? document.SelectSingleNode("//*[@*[local-name()='Id']='" + idValue + "']") as XmlElement;
            }
        }

        public void Dispose()
        {
            _listener.Stop();
            _listener.Close();
        }
    }
}
