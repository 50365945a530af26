Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace TcpSocket
    ''' <summary>
    ''' A client connection accepted by CLS_Server, seen from the server: it reads the client's
    ''' messages (one line of UTF-8 text each, as CLS_Client writes them) on its own thread and
    ''' raises OnReceive for each; OnDisconnected when the client closes. Id, Module, Name,
    ''' Description and Alias are filled in from the client's registration.
    ''' </summary>
    Public Class CLS_ConnectedClient

        Public Delegate Sub ReceiveHandler(ByVal Sender As CLS_ConnectedClient, ByVal Message As String)
        Public Delegate Sub DisconnectedHandler(ByVal Sender As CLS_ConnectedClient)

        Public Event OnReceive As ReceiveHandler
        Public Event OnDisconnected As DisconnectedHandler

        Private ReadOnly m_Writer As StreamWriter
        Private ReadOnly m_Lock As New Object

        Public ReadOnly Property SocketId As String = Guid.NewGuid().ToString()
        Public ReadOnly Property ClientSocket As Socket
        Public ReadOnly Property EndPoint As IPEndPoint
        Public Property Id As String
        Public Property [Module] As String
        Public Property Name As String
        Public Property Description As String
        Public Property [Alias] As String

        Public Sub New(ByVal AcceptedSocket As Socket)
            ClientSocket = AcceptedSocket
            EndPoint = TryCast(AcceptedSocket.RemoteEndPoint, IPEndPoint)
            Dim Stream As New NetworkStream(AcceptedSocket, False)
            m_Writer = New StreamWriter(Stream, New UTF8Encoding(False))
            Dim Reader As New StreamReader(Stream, New UTF8Encoding(False))
            Dim ReadThread As New Thread(Sub() Read(Reader)) With {.IsBackground = True}
            ReadThread.Start()
        End Sub

        ''' <summary>
        ''' Sends one message to the client; a closed connection throws.
        ''' </summary>
        Public Sub Send(ByVal Message As String)
            SyncLock m_Lock
                m_Writer.WriteLine(Message)
                m_Writer.Flush()
            End SyncLock
        End Sub

        Public Sub Close()
            Try
                ClientSocket.Shutdown(SocketShutdown.Both)
            Catch ex As Exception
            End Try
            ClientSocket.Close()
        End Sub

        Private Sub Read(ByVal Reader As StreamReader)
            ' Handlers subscribe after the constructor returns: wait until one is there.
            Do While OnReceiveEvent Is Nothing AndAlso ClientSocket.Connected
                Thread.Sleep(10)
            Loop
            Try
                Dim Line As String = Reader.ReadLine()
                Do While Line IsNot Nothing
                    RaiseEvent OnReceive(Me, Line)
                    Line = Reader.ReadLine()
                Loop
            Catch ex As IOException
            Catch ex As ObjectDisposedException
            End Try
            RaiseEvent OnDisconnected(Me)
        End Sub
    End Class
End Namespace
