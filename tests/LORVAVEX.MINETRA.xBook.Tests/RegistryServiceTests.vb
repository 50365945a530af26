Imports System.Net
Imports System.ServiceModel.Configuration
Imports System.Threading
Imports LORVAVEX.MINETRA.xBook

''' <summary>
''' The civil-registry rule: the patient's identity number is looked up in the registry's citizen
''' service (a local service here, on a free port) and the sheet is filled.
''' </summary>
Public Class RegistryServiceTests

    Private Const Reply As String =
        "<s:Envelope xmlns:s=""http://schemas.xmlsoap.org/soap/envelope/""><s:Body>" &
        "<r:BusquedaPorNuiResponse xmlns:r=""http://www.registrocivil.gob.ec""><return>" &
        "<Calle>AV. AMAZONAS</Calle><CodigoError>{0}</CodigoError><Domicilio>QUITO</Domicilio><EstadoCivil>SOLTERO</EstadoCivil>" &
        "<FechaNacimiento>01/02/1990</FechaNacimiento><Instruccion>SUPERIOR</Instruccion><LugarNacimiento>CUENCA</LugarNacimiento>" &
        "<Nombre>PEREZ ANA</Nombre><NumeroCasa>N24</NumeroCasa><Profesion>MEDICO</Profesion><Sexo>M</Sexo>" &
        "</return></r:BusquedaPorNuiResponse></s:Body></s:Envelope>"

    ''' <summary>A citizen found by the service fills the sheet's fields; one the service does not know is reported and refused.</summary>
    <Fact>
    Public Sub CitizenFoundFillsTheSheet()
        Dim Requests As New List(Of String)
        ' The service takes a free port, and the client's endpoint in the test configuration is pointed at it.
        Dim Listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        Try
            Dim Address As String = String.Format("http://127.0.0.1:{0}/ConsultaCiudadano", CType(Listener.LocalEndpoint, IPEndPoint).Port)
            Dim Client As ClientSection = CType(Global.System.Configuration.ConfigurationManager.GetSection("system.serviceModel/client"), ClientSection)
            Client.Endpoints.Cast(Of ChannelEndpointElement)().Single().Address = New Uri(Address)
            ' The service answers each call on a thread of its own with blocking reads and writes: Mono's thread
            ' pool adds no thread while the machine is busy, and an HttpListener waiting on it hung the call.
            Dim Service As New Thread(Sub()
                                          For Each Code As String In {"000", "001"}
                                              Using Connection As Sockets.TcpClient = Listener.AcceptTcpClient(), Stream As Sockets.NetworkStream = Connection.GetStream()
                                                  Requests.Add(ReadRequest(Stream))
                                                  Dim Body As Byte() = Text.Encoding.UTF8.GetBytes(String.Format(Reply, Code))
                                                  Dim Head As Byte() = Text.Encoding.ASCII.GetBytes(String.Format("HTTP/1.1 200 OK" & vbCrLf & "Content-Type: text/xml; charset=utf-8" & vbCrLf &
                                                      "Content-Length: {0}" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf, Body.Length))
                                                  Stream.Write(Head, 0, Head.Length)
                                                  Stream.Write(Body, 0, Body.Length)
                                              End Using
                                          Next
                                      End Sub) With {.IsBackground = True}
            Service.Start()
            Dim Patient As New Record(), Unknown As New Record()
            Patient.SetValue("txtIDAsegurado", " 1712345678 ")

            Using Closer As New DialogCloser()
                Assert.True(xBook.Validacion_Avanzada_(New PatientBook With {.ActiveSheet = Patient}, Nothing, "1078674785"))
                Assert.False(xBook.Validacion_Avanzada_(New PatientBook With {.ActiveSheet = Unknown}, Nothing, "1078674785"))
                Service.Join()

                Assert.Contains(">1712345678</NUI>", Requests(0))
                Assert.Equal("PEREZ ANA", Patient.Values("txtNombres"))
                Assert.Equal("Femenino", Patient.Values("txtSexo"))
                Assert.Equal("AV. AMAZONAS   N24   QUITO", Patient.Values("txtDireccion"))
                Assert.Equal({"No existe registro en el servcio web"}, Closer.Texts.ToArray())
            End Using
        Finally
            Listener.Stop()
        End Try
    End Sub

    ''' <summary>The body of an HTTP request read from the connection (the length its header gives).</summary>
    Private Shared Function ReadRequest(ByVal Stream As Sockets.NetworkStream) As String
        Dim Received As New List(Of Byte), Length As Integer = 0, HeadEnd As Integer = -1
        Dim Buffer(4095) As Byte
        Do While HeadEnd < 0 OrElse Received.Count < HeadEnd + Length
            Dim Count As Integer = Stream.Read(Buffer, 0, Buffer.Length)
            If Count = 0 Then Exit Do
            Received.AddRange(Buffer.Take(Count))
            Dim Head As String = Text.Encoding.ASCII.GetString(Received.ToArray())
            If HeadEnd < 0 AndAlso Head.Contains(vbCrLf & vbCrLf) Then
                HeadEnd = Head.IndexOf(vbCrLf & vbCrLf) + 4
                Dim Found As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(Head.Substring(0, HeadEnd), "Content-Length:\s*(\d+)", Text.RegularExpressions.RegexOptions.IgnoreCase)
                If Found.Success Then Length = Integer.Parse(Found.Groups(1).Value)
            End If
        Loop
        Return Text.Encoding.UTF8.GetString(Received.ToArray(), HeadEnd, Received.Count - HeadEnd)
    End Function

    ''' <summary>The engine's patient book: its active sheet.</summary>
    Public Class PatientBook
        Public ActiveSheet As Record
    End Class

End Class
