Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace TcpSocket
    ''' <summary>
    ''' TCP listener of the Server Zero monitor: every connection it accepts is handed to the
    ''' SocketAccepted handlers, which read and write on the socket themselves.
    ''' </summary>
    Public Class CLS_Server

        Public Class SocketAcceptedEventHandler
            Inherits EventArgs
            Public Property AcceptedClient As Socket
        End Class

        Public Event SocketAccepted As EventHandler(Of SocketAcceptedEventHandler)

        Private m_Listener As TcpListener
        Private m_Thread As Thread

        Public Sub Start(ByVal Port As Integer)
            m_Listener = New TcpListener(IPAddress.Any, Port)
            m_Listener.Start()
            m_Thread = New Thread(AddressOf Listen) With {.IsBackground = True}
            m_Thread.Start()
        End Sub

        Public Sub [Stop]()
            If m_Listener IsNot Nothing Then m_Listener.Stop()
            m_Listener = Nothing
        End Sub

        Private Sub Listen()
            Dim Listener As TcpListener = m_Listener
            Try
                Do While Listener Is m_Listener
                    Dim Accepted As Socket = Listener.AcceptSocket()
                    RaiseEvent SocketAccepted(Me, New SocketAcceptedEventHandler With {.AcceptedClient = Accepted})
                Loop
            Catch ex As SocketException
                ' Stop closes the listener, which ends the pending accept.
            Catch ex As ObjectDisposedException
            End Try
        End Sub
    End Class
End Namespace
