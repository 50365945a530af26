Imports LORVAVEX.EVRERA.TcpSocket

Namespace BusinessLayer
''' <summary>
''' Clase encargada de la comunicación con el Server Zero
''' </summary>
Public Class CLS_ServerZeroClient

#Region "Events"

    Public Event OnResquest As ServerZeroRequestHandler
    Public Event OnResponse As ServerZeroResponseHandler
    Public Event OnServerZeroConnection As ServerConnectionHandler
    Public Event OnMonitoring As ServerMonitoringHandler
    Public Event OnStatusChange As StatusChangeHandler

#End Region ' Events

#Region "Declarations"

    Private oClient As New CLS_Client
    Private _ClientInfo As Client_Info

#End Region ' Declarations

#Region "Properties"

    Public ReadOnly Property ClientInfo As Client_Info
        Get
            Return _ClientInfo
        End Get
    End Property

    Public ReadOnly Property Connecting As Boolean
        Get
            Return oClient.Connecting
        End Get
    End Property

#End Region ' Properties

    Public Sub New(ByVal ClientInfo As Client_Info)

        ' Id, Module and Name are required because they are sent in the registration message.
        ' Description and Alias may be empty.
        If ClientInfo Is Nothing Then _
            Throw New Exception("Parámetro no válido. El Cliente se encuentra nulo.")
        If String.IsNullOrEmpty(ClientInfo.Id) Then _
            Throw New Exception("El Id del Cliente no puede ser nulo o vacío.")
        If String.IsNullOrEmpty(ClientInfo.Module) Then _
            Throw New Exception("El Módulo del Cliente no puede ser nulo o vacío.")
        If String.IsNullOrEmpty(ClientInfo.Name) Then _
            Throw New Exception("El Nombre del Cliente no puede ser nulo o vacío.")

        _ClientInfo = ClientInfo

        ' Handlers are attached once here, and the same oClient is reused across every Connect and
        ' Disconnect call.
        AddHandler oClient.OnServerConnection, AddressOf onServerConnection
        AddHandler oClient.OnReceive, AddressOf onReceiveCli

    End Sub

    Public Sub Connect(ByVal HostName As String, ByVal Port As Integer, Optional ByVal ReconnectionTime As Integer = 1000)

        ' Status is reset to DESCONECTADO before connecting. CONECTADO or ERROR_DE_CONEXION
        ' follows later from onServerConnection.
        updateStatus(eStatus.DESCONECTADO)

        If Not oClient Is Nothing Then
            oClient.Connect(HostName, Port, ReconnectionTime)
        End If

    End Sub

    Public Sub Disconnect()

        If Not oClient Is Nothing Then
            oClient.Disconnect()
        End If

        ' DESCONECTADO is reported after the underlying client is told to disconnect, whether or
        ' not a connection existed.
        updateStatus(eStatus.DESCONECTADO)

    End Sub

    Public Sub SendRequest(request As Request)
        If request Is Nothing Then _
            Throw New Exception("Parámetro no válido. El valor está vacío.")
        ' The Request is serialized into Data, and then the envelope is serialized, so Data
        ' travels as a JSON string inside the outer JSON. The receiver must decode in two steps,
        ' as onReceiveCli does.
        Dim message As New MessageType With
            {
            .Type = eMessageType.REQUEST,
            .Data = CLS_Json.SerializeObject(request)
            }
        Dim oJson = CLS_Json.SerializeObject(message)
        oClient.Send(oJson)
    End Sub

    Public Sub SendResponse(response As Response)
        If response Is Nothing Then _
            Throw New Exception("Parámetro no válido. El valor está vacío.")
        Dim message As New MessageType With
            {
            .Type = eMessageType.RESPONSE,
            .Data = CLS_Json.SerializeObject(response)
            }
        Dim oJson = CLS_Json.SerializeObject(message)
        oClient.Send(oJson)
    End Sub

    Private Sub updateStatus(ByVal Status As eStatus)
        RaiseEvent OnStatusChange(Status)
    End Sub

    Private Sub onServerConnection(ByVal Sender As CLS_Client, ByVal e As CLS_Client.ServerConnectionEventArgs)
        Try
            If e.IsConnected Then
                ' CONECTADO is raised before the registration is sent. If Send throws, handlers
                ' have already seen CONECTADO, the error is only written to the console, and
                ' OnServerZeroConnection is not raised.
                updateStatus(eStatus.CONECTADO)
                ' Each connection event that reports IsConnected sends ClientInfo again as a
                ' REGISTER_APPLICATION message, so the server receives a registration for every
                ' successful connection.
                Dim message As New MessageType With {
                    .Type = eMessageType.REGISTER_APPLICATION,
                    .Data = CLS_Json.SerializeObject(ClientInfo)
                }
                oClient.Send(CLS_Json.SerializeObject(message))
            Else
                updateStatus(eStatus.ERROR_DE_CONEXION)
            End If

            RaiseEvent OnServerZeroConnection(New ConnectionStatus With {
                               .IsConnected = e.IsConnected,
                               .MessageResult = e.Message})
        Catch ex As Exception
            ' Exceptions from the status handlers or from Send are only written to the console and
            ' are not passed on to the caller.
            Console.WriteLine($"Error REQUEST => {ex.Message}")
        End Try
    End Sub

    Private Sub onReceiveCli(ByVal Sender As CLS_Client, ByVal e As String)
        Try

            ' Any failure while decoding (malformed JSON, a null envelope or bad Data) lands in
            ' the Catch below. The message is dropped without raising an event.
            Dim oRaw As MessageType = TryCast(CLS_Json.DeserializeObject(e, GetType(MessageType)), MessageType)
            Select Case oRaw.Type
                Case eMessageType.REQUEST
                    Dim oRequest = TryCast(CLS_Json.DeserializeObject(oRaw.Data, GetType(Request)), Request)
                    ' Data that deserializes to Nothing is skipped without an event.
                    If oRequest Is Nothing Then Exit Select
                    RaiseEvent OnResquest(Me, oRequest)
                Case eMessageType.RESPONSE
                    Dim oResponse = TryCast(CLS_Json.DeserializeObject(oRaw.Data, GetType(Response)), Response)
                    If oResponse Is Nothing Then Exit Select
                    RaiseEvent OnResponse(Me, oResponse)
                Case eMessageType.MONITORING_STATUS
                    Dim oStatus = TryCast(CLS_Json.DeserializeObject(oRaw.Data, GetType(MonitoringStatus)), MonitoringStatus)
                    If oStatus Is Nothing Then Exit Select
                    ' Actualizando el Estatus del Monitoreo
                    If oStatus.IsMonitoring Then
                        updateStatus(eStatus.MONITOREANDO)
                    Else
                        updateStatus(eStatus.CONECTADO)
                    End If
                    RaiseEvent OnMonitoring(oStatus)
                ' Incoming REGISTER_APPLICATION messages are ignored, and any other Type value
                ' falls through with no action.
                Case eMessageType.REGISTER_APPLICATION
                    ' No utilizado

            End Select

        Catch ex As Exception
            Console.WriteLine($"Error RESPONSE => {ex.Message}")
        End Try
    End Sub

#Region "Models"

    ''' <summary>
    ''' Enumerables de Estatus del Servidor Zero
    ''' </summary>
    Public Enum eStatus
        ''' <summary>
        ''' Connection is not establish
        ''' </summary>
        DESCONECTADO = 0
        ''' <summary>
        ''' Connection is stablish
        ''' </summary>
        CONECTADO = 1
        ''' <summary>
        ''' Connection is stablish and the system is monitoring
        ''' </summary>
        MONITOREANDO = 3
        ''' <summary>
        ''' Error on the connection
        ''' </summary>
        ERROR_DE_CONEXION = 4
    End Enum

    ''' <summary>
    ''' Enumerables de Tipo de Mensaje
    ''' </summary>
    Public Enum eMessageType
        ''' <summary>
        ''' Enviar Solicitud de Datos
        ''' </summary>
        REQUEST = 0
        ''' <summary>
        ''' Enviando Respuesta de Solicitud de Datos
        ''' </summary>
        RESPONSE = 1
        ''' <summary>
        ''' Habilitar Control de Mensajes
        ''' </summary>
        REGISTER_APPLICATION = 2
        ''' <summary>
        ''' Registrar Monitoreo
        ''' </summary>
        MONITORING_STATUS = 3
    End Enum

    ''' <summary>
    ''' Enumerable de Tipo de Solicitud de Mensaje
    ''' </summary>
    Public Enum eRequestType
        ''' <summary>
        ''' Estatus del Servidor
        ''' </summary>
        ESTATUS = 0
        ''' <summary>
        ''' Iniciar Proceso Contable
        ''' </summary>
        INICIAR_PROCESO = 1
        ''' <summary>
        ''' Detener Proceso Contable
        ''' </summary>
        DETENER_PROCESO = 2
        ''' <summary>
        ''' Cerrarse
        ''' </summary>
        CERRARSE = 3
        ''' <summary>
        ''' Guardar en Bitácora
        ''' </summary>
        GUARDAR_EN_BITACORA = 4
        ''' <summary>
        ''' Procesar Variable
        ''' </summary>
        PROCESAR_VARIABLE = 5
        ''' <summary>
        ''' Request types of the SATProcess processes and service (061): presence check, start,
        ''' close and finish of a process, read/send of the service's data, progress feedback,
        ''' an on-demand run and a data request.
        ''' </summary>
        PING = 6
        START = 7
        CLOSE = 8
        FINISH = 9
        [GET] = 10
        SEND = 11
        FeedBack = 12
        OnDemmand = 13
        Data = 14
        ''' <summary>
        ''' Requests to the black-list processes: pause and resume the work, its name, reload the
        ''' configuration, the step it is on.
        ''' </summary>
        PAUSE = 15
        [RESUME] = 16
        Name = 17
        LoadConfig = 18
        [Step] = 19
        ' the service's status, as AuditaNETCore's service and its monitor ask it
        StatusRequest = ESTATUS
    End Enum

    ''' <summary>
    ''' Informacón del Cliente
    ''' </summary>
    Public Class Client_Info
        Public Property Id As String
        Public Property [Module] As String
        Public Property Name As String
        Public Property Description As String
        Public Property [Alias] As String
        ''' <summary>
        ''' Monitorable defaults to True and is sent with the rest of ClientInfo at registration.
        ''' </summary>
        Public Property Monitorable As Boolean = True
    End Class

    ''' <summary>
    ''' Objeto de Conexión
    ''' </summary>
    Public Class ConnectionInfo
        ''' <summary>
        ''' Habilitar
        ''' </summary>
        ''' <returns></returns>
        Public Property Enabled As Boolean = False
        ''' <summary>
        ''' HostName
        ''' </summary>
        ''' <returns></returns>
        Public Property HostName As String = "localhost"
        ''' <summary>
        ''' Puerto de Conexión
        ''' </summary>
        ''' <returns></returns>
        Public Property Port As Integer = 3578
    End Class

    Public Class Request
        ''' <summary>
        ''' Every new Request gets a fresh GUID. A reply carries it back in Response.RequestId.
        ''' </summary>
        Public Property Id As String = Guid.NewGuid.ToString
        Public Property ResquestType As eRequestType
        Public Property Description As String
        Public Property Data As String
        Private _RequestDate As DateTime = DateTime.UtcNow
        Public Property RequestDate As DateTime
            Get
                ' SpecifyKind only changes the Kind flag and never the ticks. The stored clock
                ' value is kept as given and labelled Utc on both get and set.
                Return DateTime.SpecifyKind(_RequestDate, DateTimeKind.Utc)
            End Get
            Set(value As DateTime)
                _RequestDate = DateTime.SpecifyKind(value, DateTimeKind.Utc)
            End Set
        End Property
    End Class

    Public Class Response
        Public Property Id As String = Guid.NewGuid.ToString
        Public Property RequestId As String
        Public Property OK As Boolean
        Public Property Description As String
        Public Property Data As String
        Private _ResponseDate As DateTime = DateTime.UtcNow
        Public Property ResponseDate As DateTime
            Get
                Return DateTime.SpecifyKind(_ResponseDate, DateTimeKind.Utc)
            End Get
            Set(value As DateTime)
                _ResponseDate = DateTime.SpecifyKind(value, DateTimeKind.Utc)
            End Set
        End Property
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Use this constructor when answering a Request, and pass that request's Id so the peer
        ''' can match the reply.
        ''' </summary>
        Public Sub New(ByVal RequestId As String)
            Me.RequestId = RequestId
        End Sub
    End Class

    ''' <summary>
    ''' Mensaje del Servidor Conectado
    ''' </summary>
    Public Class ConnectionStatus
        Public Property IsConnected As Boolean
        Public Property MessageResult As String
    End Class

    ''' <summary>
    ''' Mensaje de los envíos que se definen dentro de este componentente
    ''' </summary>
    Public Class MessageType
        Public Property Type As eMessageType
        Public Property Key As String
        Public Property Data As String
    End Class

    ''' <summary>
    ''' Estatus de Monitoreando
    ''' </summary>
    Public Class MonitoringStatus
        Public Property IsMonitoring As Boolean
    End Class

#End Region ' Models

#Region "Delegates"

    Public Delegate Sub ServerConnectionHandler(ByVal e As ConnectionStatus)

    Public Delegate Sub ServerMonitoringHandler(ByVal e As MonitoringStatus)

    Public Delegate Sub ServerZeroRequestHandler(ByVal sender As CLS_ServerZeroClient, ByVal e As Request)
    Public Delegate Sub ServerZeroResponseHandler(ByVal sender As CLS_ServerZeroClient, ByVal e As Response)

    Public Delegate Sub StatusChangeHandler(ByVal Status As eStatus)

#End Region ' Delegates

End Class
End Namespace
