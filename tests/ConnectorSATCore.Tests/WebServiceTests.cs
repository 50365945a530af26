using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml.Linq;
using ConnectorSATCore.BusinessLayer;
using Xunit;

namespace ConnectorSATCore.Tests
{
    public class WebServiceTests
    {
        [Fact]
        public void Invoke_SendsTheGeneratedEnvelopeAndKeepsTheServersReply()
        {
            var socket = new TcpListener(IPAddress.Loopback, 0);
            socket.Start();
            string url = "http://127.0.0.1:" + ((IPEndPoint)socket.LocalEndpoint).Port + "/";
            socket.Stop();
            string[] replies = { "<?xml version=\"1.0\" encoding=\"utf-8\"?><Respuesta>ok</Respuesta>", "Servicio no disponible" };
            var received = new List<string>();
            using (var listener = new HttpListener())
            {
                listener.Prefixes.Add(url);
                listener.Start();
                new Thread(() =>
                {
                    for (int i = 0; i < replies.Length; i++)
                    {
                        HttpListenerContext context = listener.GetContext();
                        received.Add(new StreamReader(context.Request.InputStream, Encoding.UTF8).ReadToEnd());
                        byte[] bytes = Encoding.UTF8.GetBytes(replies[i]);
                        context.Response.StatusCode = i == 0 ? 200 : 503;
                        context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                        context.Response.Close();
                    }
                }) { IsBackground = true }.Start();
                var soap = new CLS_WebService.SOAP(url);
                var request = new CLS_WebService.SOAP.WsRequestInfo { MethodName = "Consulta", Params = new Dictionary<string, string> { { "Id", "7" } } };

                CLS_WebService.SOAP.WsResponseInfo xml = soap.Invoke(request);
                CLS_WebService.SOAP.WsResponseInfo text = soap.Invoke(request);

                Assert.Equal("7", XDocument.Parse(received[0]).Descendants(XName.Get("Id", CLS_WebService.SOAP.DefaultNameSpace)).Single().Value);
                Assert.Equal("<?xml version=\"1.0\" encoding=\"utf-8\"?>\n<Respuesta>ok</Respuesta>", xml.ResponseString);
                Assert.Equal((HttpStatusCode)503, text.StatusCode);
                Assert.Null(text.ResponseXml);
                Assert.Equal("Servicio no disponible", text.ResponseString);
            }
        }
    }
}
