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

    ''' <summary>A citizen found by the service fills the sheet's fields; one the service does not know is reported.</summary>
    <Fact>
    Public Sub CitizenFoundFillsTheSheet()
        Dim Requests As New List(Of String)
        Using Listener As New HttpListener()
            ' The service takes a free port, and the client's endpoint in the test configuration is pointed at it.
            Dim Probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
            Probe.Start()
            Dim Address As String = String.Format("http://127.0.0.1:{0}/ConsultaCiudadano", CType(Probe.LocalEndpoint, IPEndPoint).Port)
            Probe.Stop()
            Listener.Prefixes.Add(Address & "/")
            Listener.Start()
            Dim Client As ClientSection = CType(Global.System.Configuration.ConfigurationManager.GetSection("system.serviceModel/client"), ClientSection)
            Client.Endpoints.Cast(Of ChannelEndpointElement)().Single().Address = New Uri(Address)
            ' Mono's thread pool adds no thread while the machine is busy, and the service's and the client's I/O
            ' each wait on one (the call timed out under load): the service answers on a thread of its own.
            ThreadPool.SetMinThreads(16, 16)
            Dim Service As New Thread(Sub()
                                               For Each Code As String In {"000", "001"}
                                                   Dim Context As HttpListenerContext = Listener.GetContext()
                                                   Using Reader As New StreamReader(Context.Request.InputStream)
                                                       Requests.Add(Reader.ReadToEnd())
                                                   End Using
                                                   Dim Body As Byte() = Text.Encoding.UTF8.GetBytes(String.Format(Reply, Code))
                                                   Context.Response.ContentType = "text/xml; charset=utf-8"
                                                   Context.Response.OutputStream.Write(Body, 0, Body.Length)
                                                   Context.Response.Close()
                                               Next
                                           End Sub) With {.IsBackground = True}
            Service.Start()
            Dim Patient As New Record(), Unknown As New Record()
            Patient.SetValue("txtIDAsegurado", " 1712345678 ")

            Using Closer As New DialogCloser()
                Assert.True(xBook.Validacion_Avanzada_(New PatientBook With {.ActiveSheet = Patient}, Nothing, "1078674785"))
                Assert.True(xBook.Validacion_Avanzada_(New PatientBook With {.ActiveSheet = Unknown}, Nothing, "1078674785"))
                Service.Join()

                Assert.Contains(">1712345678</NUI>", Requests(0))
                Assert.Equal("PEREZ ANA", Patient.Values("txtNombres"))
                Assert.Equal("Femenino", Patient.Values("txtSexo"))
                Assert.Equal("AV. AMAZONAS   N24   QUITO", Patient.Values("txtDireccion"))
                Assert.Equal({"No existe registro en el servcio web"}, Closer.Texts.ToArray())
            End Using
        End Using
    End Sub

    ''' <summary>The engine's patient book: its active sheet.</summary>
    Public Class PatientBook
        Public ActiveSheet As Record
    End Class

End Class
