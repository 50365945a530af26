Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace TcpSocket
    ''' <summary>
    ''' TCP client of the Server Zero monitor. Each message is one line of UTF-8 text. While it is
    ''' not told to disconnect it reconnects after ReconnectionTime milliseconds whenever the
    ''' connection fails or drops, and reports every attempt through OnServerConnection.
    ''' </summary>
    Public Class CLS_Client

        Public Class ServerConnectionEventArgs
            Inherits EventArgs
            Public Property IsConnected As Boolean
            Public Property Message As String
        End Class

        Public Delegate Sub ServerConnectionHandler(ByVal Sender As CLS_Client, ByVal e As ServerConnectionEventArgs)
        Public Delegate Sub ReceiveHandler(ByVal Sender As CLS_Client, ByVal e As String)

        Public Event OnServerConnection As ServerConnectionHandler
        Public Event OnReceive As ReceiveHandler

        Private m_Client As TcpClient
        Private m_Writer As StreamWriter
        Private m_Thread As Thread
        Private m_Stop As Boolean
        Private ReadOnly m_Lock As New Object

        Public Property Connecting As Boolean

        Public Sub Connect(ByVal HostName As String, ByVal Port As Integer, Optional ByVal ReconnectionTime As Integer = 1000)
            Disconnect()
            m_Stop = False
            Connecting = True
            m_Thread = New Thread(Sub() Run(HostName, Port, ReconnectionTime)) With {.IsBackground = True}
            m_Thread.Start()
        End Sub

        Public Sub Disconnect()
            m_Stop = True
            Connecting = False
            CloseClient()
        End Sub

        ''' <summary>
        ''' Sends one message; without a connection it throws.
        ''' </summary>
        Public Sub Send(ByVal Message As String)
            SyncLock m_Lock
                If m_Writer Is Nothing Then Throw New InvalidOperationException("No hay conexión con el servidor.")
                m_Writer.WriteLine(Message)
                m_Writer.Flush()
            End SyncLock
        End Sub

        Private Sub Run(ByVal HostName As String, ByVal Port As Integer, ByVal ReconnectionTime As Integer)
            Do While Not m_Stop
                Try
                    Dim Client As New TcpClient()
                    Client.Connect(HostName, Port)
                    Dim Reader As New StreamReader(Client.GetStream(), New UTF8Encoding(False))
                    SyncLock m_Lock
                        m_Client = Client
                        m_Writer = New StreamWriter(Client.GetStream(), New UTF8Encoding(False))
                    End SyncLock
                    Connecting = False
                    RaiseEvent OnServerConnection(Me, New ServerConnectionEventArgs With {.IsConnected = True, .Message = String.Empty})
                    Dim Line As String = Reader.ReadLine()
                    Do While Line IsNot Nothing
                        RaiseEvent OnReceive(Me, Line)
                        Line = Reader.ReadLine()
                    Loop
                    CloseClient()
                    If Not m_Stop Then RaiseEvent OnServerConnection(Me, New ServerConnectionEventArgs With {.IsConnected = False, .Message = "El servidor cerró la conexión."})
                Catch ex As Exception
                    CloseClient()
                    If Not m_Stop Then RaiseEvent OnServerConnection(Me, New ServerConnectionEventArgs With {.IsConnected = False, .Message = ex.Message})
                End Try
                If Not m_Stop Then
                    Connecting = True
                    Thread.Sleep(Math.Max(ReconnectionTime, 1))
                End If
            Loop
        End Sub

        Private Sub CloseClient()
            SyncLock m_Lock
                If m_Client IsNot Nothing Then m_Client.Close()
                m_Client = Nothing
                m_Writer = Nothing
            End SyncLock
        End Sub
    End Class
End Namespace
