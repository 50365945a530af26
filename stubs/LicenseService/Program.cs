// Stand-in for the licence web service the programs call (MinetraLicenseService, SOAP 1.1,
// document/literal, namespace http://tempuri.org/). It always refuses: no licence, serial,
// satellite or project is ever granted. Objects come back absent (Nothing to the client),
// lists empty, yes/no answers false, numbers 0, and the checks that answer in text say that
// the licence was not found. Only HelloWorld answers, so a client can tell the service is up.
//
// Usage: dotnet LicenseService.dll [--port N]   (default 8031; listens on http://127.0.0.1:N/)
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace LicenseServiceStandIn;

public static class Program
{
    const string Tempuri = "http://tempuri.org/";
    const string SoapEnvelope = "http://schemas.xmlsoap.org/soap/envelope/";
    const string NotFound = "Licencia no encontrada. Licencia DESACTIVADA.";

    enum Answer { Absent, Empty, False, Zero, NotFoundText, EmptyText, Hello }

    // Each operation of the service and the refusal it gets.
    static readonly Dictionary<string, Answer> Operations = new(StringComparer.Ordinal)
    {
        ["HelloWorld"] = Answer.Hello,
        ["GetLicense"] = Answer.Absent,
        ["GetLicenseOwner"] = Answer.Absent,
        ["CreateDemoLicense"] = Answer.Absent,
        ["GetMinetraConnectionInfo"] = Answer.Absent,
        ["GetProject"] = Answer.Absent,
        ["GetProjectByCode"] = Answer.Absent,
        ["GetSatelliteSerialKey"] = Answer.Absent,
        ["GetObtenerVersion"] = Answer.Absent,
        ["GetVersionByLicenseAndProject"] = Answer.Absent,
        ["GetFoliosDescargados"] = Answer.Absent,
        ["GetProjects"] = Answer.Empty,
        ["GetProjectSerialKey"] = Answer.Empty,
        ["GetTellMeProjects"] = Answer.Empty,
        ["GetTrainingSatellites"] = Answer.Empty,
        ["ListasRFC"] = Answer.Empty,
        ["CanCreateNewProject"] = Answer.False,
        ["DeleteProject"] = Answer.False,
        ["RecoverSecurityCode"] = Answer.False,
        ["RegisterSatelliteSerialKey"] = Answer.False,
        ["SaveSecurityInfo"] = Answer.False,
        ["UnregisterSatellite"] = Answer.False,
        ["UpdateProjectVersion"] = Answer.False,
        ["CreateProject"] = Answer.Zero,
        ["CreateTrainingProject"] = Answer.Zero,
        ["ExistsRFC"] = Answer.Zero,
        ["GetDatabaseUse"] = Answer.Zero,
        ["GetFoliosLicense"] = Answer.Zero,
        ["LoadBlacklist"] = Answer.Zero,
        ["LoadBlacklistIndividual"] = Answer.Zero,
        ["RegisterSatellite"] = Answer.Zero,
        ["RegisterTellMe"] = Answer.Zero,
        ["SaveInfoCambioCFDI33"] = Answer.Zero,
        ["VerifyLicenseExpiration"] = Answer.NotFoundText,
        ["SatelliteSerialIsValidForRegister"] = Answer.NotFoundText,
        ["SetFoliosLicense"] = Answer.NotFoundText,
        ["GetObtenerUrlDescarga"] = Answer.EmptyText,
    };

    public static int Main(string[] args)
    {
        int port = 8031;
        for (int i = 0; i < args.Length - 1; i++)
            if (args[i] == "--port") port = int.Parse(args[i + 1]);

        using var listener = new HttpListener();
        listener.Prefixes.Add($"http://127.0.0.1:{port}/");
        listener.Start();
        Console.WriteLine($"Licence service stand-in (refuses everything) on http://127.0.0.1:{port}/");
        while (true)
        {
            var context = listener.GetContext();
            try { Handle(context); }
            catch (Exception ex) { Console.Error.WriteLine(ex.Message); }
            finally { context.Response.Close(); }
        }
    }

    static void Handle(HttpListenerContext context)
    {
        string body;
        using (var reader = new StreamReader(context.Request.InputStream, Encoding.UTF8))
            body = reader.ReadToEnd();

        string operation = OperationOf(context.Request.Headers["SOAPAction"], body);
        Console.WriteLine($"{DateTime.Now:HH:mm:ss} {operation ?? "(no operation)"}");
        if (operation == null || !Operations.TryGetValue(operation, out var answer))
        {
            Write(context.Response, 500, Fault($"Operation '{operation}' is not offered by this service."));
            return;
        }
        Write(context.Response, 200, Response(operation, answer));
    }

    // The operation: the SOAPAction header (http://tempuri.org/Name), else the body's first element.
    static string OperationOf(string soapAction, string body)
    {
        if (!string.IsNullOrWhiteSpace(soapAction))
        {
            var action = soapAction.Trim('"');
            return action.StartsWith(Tempuri) ? action.Substring(Tempuri.Length) : action;
        }
        try
        {
            var request = XDocument.Parse(body).Root?.Element(XName.Get("Body", SoapEnvelope))?.Elements().FirstOrDefault();
            return request?.Name.LocalName;
        }
        catch (System.Xml.XmlException) { return null; }
    }

    static string Response(string operation, Answer answer)
    {
        XNamespace ns = Tempuri;
        var response = new XElement(ns + operation + "Response");
        var result = ns + operation + "Result";
        switch (answer)
        {
            case Answer.Absent: break;                                  // no result element: Nothing
            case Answer.Empty: response.Add(new XElement(result)); break; // an empty list
            case Answer.False: response.Add(new XElement(result, "false")); break;
            case Answer.Zero: response.Add(new XElement(result, "0")); break;
            case Answer.NotFoundText: response.Add(new XElement(result, NotFound)); break;
            case Answer.EmptyText: response.Add(new XElement(result, "")); break;
            case Answer.Hello: response.Add(new XElement(result, "Hello World")); break;
        }
        return Envelope(response);
    }

    static string Fault(string message)
    {
        XNamespace soap = SoapEnvelope;
        return Envelope(new XElement(soap + "Fault",
            new XElement("faultcode", "soap:Client"),
            new XElement("faultstring", message)));
    }

    static string Envelope(XElement content)
    {
        XNamespace soap = SoapEnvelope;
        var envelope = new XElement(soap + "Envelope",
            new XAttribute(XNamespace.Xmlns + "soap", SoapEnvelope),
            new XElement(soap + "Body", content));
        return "<?xml version=\"1.0\" encoding=\"utf-8\"?>" + envelope.ToString(SaveOptions.DisableFormatting);
    }

    static void Write(HttpListenerResponse response, int status, string xml)
    {
        var bytes = Encoding.UTF8.GetBytes(xml);
        response.StatusCode = status;
        response.ContentType = "text/xml; charset=utf-8";
        response.ContentLength64 = bytes.Length;
        response.OutputStream.Write(bytes, 0, bytes.Length);
    }
}
