using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using ConnectorSATCore.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using static LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Client of the request service (SATProcessCore_RequestService1_Service) that keeps a copy
    /// of each client's SAT requests, downloads and packages. Calls go as XML envelopes
    /// (Call/Header/Entity/Parameter) and answers come back as Response/Answer/Result and
    /// Response/Entities/Entity elements.
    /// </summary>
    public class CLS_RequestService
    {
        private const string ServiceNamespace = "http://tempuri.org/";

        /// <summary>
        /// Estuder database of the project the calls are made for.
        /// </summary>
        public string EstuderConnectionString { get; private set; }

        public CLS_RequestService(string EstuderConnectionString)
        {
            this.EstuderConnectionString = EstuderConnectionString;
        }

        /// <summary>
        /// For the signed-in project (AuditaNET's own calls).
        /// </summary>
        public CLS_RequestService() : this(CONFIG?.EstuderConnectionString)
        {
        }

        /// <summary>
        /// Envelope of a call about an entity (Solicitud, Descarga, RespaldoPaquete...) of a
        /// project, signed with the installation's licence.
        /// </summary>
        public XDocument CreateXML_Call(string Entity, Dictionary<string, string> Parameters, int ProjectId = 0)
        {
            return new XDocument(new XElement("Call",
                new XElement("Header",
                    new XAttribute("License", CONFIG?.LicenseSerial ?? string.Empty),
                    new XAttribute("ProjectId", ProjectId),
                    new XAttribute("Date", DateTime.Now.ToString("s"))),
                new XElement("Entity",
                    new XAttribute("Name", Entity),
                    (Parameters ?? new Dictionary<string, string>()).Select(p => new XElement("Parameter", new XAttribute("Name", p.Key), new XAttribute("Value", p.Value ?? string.Empty))))));
        }

        /// <summary>
        /// Attribute named by the last item of the path, on the element reached through the
        /// others (e.g. Response, Answer, Result, Value); empty when any of them is missing.
        /// </summary>
        public string GetValueAttrib(XDocument Document, params string[] Path)
        {
            if (Document?.Root == null || Path == null || Path.Length < 2 || Document.Root.Name.LocalName != Path[0])
                return string.Empty;
            XElement element = Document.Root;
            for (int i = 1; i < Path.Length - 1 && element != null; i++)
                element = element.Elements().FirstOrDefault(e => e.Name.LocalName == Path[i]);
            return element?.Attribute(Path[Path.Length - 1])?.Value ?? string.Empty;
        }

        public XDocument GetRequestSAT(XDocument Call) => Send("GetRequestSAT", Call, null);

        public XDocument SaveRequestSAT(XDocument Call) => Send("SaveRequestSAT", Call, null);

        public XDocument SaveDownloadSAT(XDocument Call) => Send("SaveDownloadSAT", Call, null);

        public XDocument SavePackageBackSAT(XDocument Call, byte[] Package) => Send("SavePackageBackSAT", Call, Package);

        /// <summary>
        /// Id of the request on the server (0 when it is not there).
        /// </summary>
        public int GetRequestIdOnServer(CLS_SolicitudInfo Solicitud)
        {
            XDocument answer = Send("ExistRequestSAT", CreateXML_Call("Solicitud", new Dictionary<string, string> { { "IdRequestSAT", Solicitud.IdSolicitud } }, Solicitud.ProjectId), null);
            int id;
            return int.TryParse(GetValueAttrib(answer, "Response", "Answer", "Result", "Value"), out id) ? id : 0;
        }

        /// <summary>
        /// Records a new status of the request on the server.
        /// </summary>
        public void UpdateStatusRequestOnServer(CLS_SolicitudInfo Solicitud, string Status)
        {
            XDocument answer = Send("UpdateRequestSAT", CreateXML_Call("Solicitud", new Dictionary<string, string>
            {
                { "IdRequestSAT", Solicitud.IdSolicitud },
                { "StatusSAT", Status }
            }, Solicitud.ProjectId), null);
            string comments = GetValueAttrib(answer, "Response", "Answer", "Result", "Comments");
            if (!string.IsNullOrEmpty(comments))
                throw new Exception("UpdateStatusRequestOnServer: " + comments);
        }

        /// <summary>
        /// Whether the service keeps packages for the company's RFC; false when the service does
        /// not answer.
        /// </summary>
        public static bool CanBackupOnServer(string RFC, string LogIdentifier = "Service_Log")
        {
            try
            {
                CLS_RequestService service = new CLS_RequestService(null);
                XDocument answer = service.Send("GetClientSAT", service.CreateXML_Call("Cliente", new Dictionary<string, string> { { "RFC", RFC } }, 0), null);
                int value;
                return int.TryParse(service.GetValueAttrib(answer, "Response", "Answer", "Result", "Value"), out value) && value > 0;
            }
            catch (Exception ex)
            {
                SATProcessCore.Global.Funciones.Log("CanBackupOnServer: " + ex.Message, LogIdentifier);
                return false;
            }
        }

        /// <summary>
        /// Sends the envelope (and the package, in Base64) to a method of the service and returns
        /// the answer envelope.
        /// </summary>
        protected XDocument Send(string Method, XDocument Call, byte[] Package)
        {
            Dictionary<string, string> parameters = new Dictionary<string, string> { { "xmlCall", Call.ToString(SaveOptions.DisableFormatting) } };
            if (Package != null)
                parameters.Add("package", Convert.ToBase64String(Package));

            CLS_WebService.SOAP soap = new CLS_WebService.SOAP(SATProcessCore.Properties.Settings.Default.SATProcessCore_RequestService1_Service, ServiceNamespace);
            CLS_WebService.SOAP.WsResponseInfo response = soap.Invoke(new CLS_WebService.SOAP.WsRequestInfo
            {
                MethodName = Method,
                SoapAction = ServiceNamespace + Method,
                Params = parameters,
                Encode = true
            });
            if (response?.ResponseXml == null)
                throw new Exception(string.Format("{0}: {1}", Method, response?.ResponseExceptionInfo?.Message ?? "sin respuesta del servicio"));

            XElement result = response.ResponseXml.Descendants().FirstOrDefault(e => e.Name.LocalName == Method + "Result");
            if (result == null || string.IsNullOrWhiteSpace(result.Value))
                throw new Exception(string.Format("{0}: respuesta vacía del servicio", Method));
            return XDocument.Parse(result.Value);
        }
    }
}
