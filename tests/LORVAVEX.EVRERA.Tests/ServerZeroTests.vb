Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.TcpSocket

''' <summary>
''' CLS_ServerZeroClient: a program registers with the Server Zero monitor and answers its
''' requests, over the TCP client and server of the library.
''' </summary>
Public Class ServerZeroTests
    <Fact>
    Public Sub ClientRegistersAndReceivesRequests()
        Dim Probe As New TcpListener(IPAddress.Loopback, 0)
        Probe.Start()
        Dim Port As Integer = CType(Probe.LocalEndpoint, IPEndPoint).Port
        Probe.Stop()

        Dim Server As New CLS_Server()
        Dim Accepted As Socket = Nothing
        Dim AcceptedDone As New ManualResetEventSlim(False)
        AddHandler Server.SocketAccepted, Sub(s, e)
                                              Accepted = e.AcceptedClient
                                              AcceptedDone.Set()
                                          End Sub
        Server.Start(Port)

        Dim Client As New CLS_ServerZeroClient(New CLS_ServerZeroClient.Client_Info With {.Id = "42", .Module = "Guardata", .Name = "Importador"})
        Dim Received As CLS_ServerZeroClient.Request = Nothing
        Dim RequestDone As New ManualResetEventSlim(False)
        AddHandler Client.OnResquest, Sub(s, r)
                                          Received = r
                                          RequestDone.Set()
                                      End Sub
        Try
            Client.Connect("localhost", Port)
            Assert.True(AcceptedDone.Wait(10000))
            Using Stream As New NetworkStream(Accepted), Reader As New IO.StreamReader(Stream), Writer As New IO.StreamWriter(Stream)
                Dim Registration = CType(CLS_Json.DeserializeObject(Reader.ReadLine(), GetType(CLS_ServerZeroClient.MessageType)), CLS_ServerZeroClient.MessageType)
                Assert.Equal(CLS_ServerZeroClient.eMessageType.REGISTER_APPLICATION, Registration.Type)
                Assert.Contains("""Id"":""42""", Registration.Data)

                Dim Request As New CLS_ServerZeroClient.Request With {.ResquestType = CLS_ServerZeroClient.eRequestType.ESTATUS, .Data = "ping"}
                Writer.WriteLine(CLS_Json.SerializeObject(New CLS_ServerZeroClient.MessageType With {.Type = CLS_ServerZeroClient.eMessageType.REQUEST, .Data = CLS_Json.SerializeObject(Request)}))
                Writer.Flush()
                Assert.True(RequestDone.Wait(10000))
                Assert.Equal(Request.Id, Received.Id)
                Assert.Equal("ping", Received.Data)
            End Using
        Finally
            Client.Disconnect()
            Server.Stop()
        End Try
    End Sub
End Class
