Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' A mail server for a test: on a free port of 127.0.0.1 it takes the messages a program sends (SMTP without
''' authentication or TLS) and keeps each one's recipients and text.
''' </summary>
Public NotInheritable Class SmtpReceiver
    Implements IDisposable

    Private ReadOnly Listener As New TcpListener(IPAddress.Loopback, 0)
    Public ReadOnly Messages As New System.Collections.Concurrent.ConcurrentQueue(Of String)

    Public Sub New()
        Listener.Start()
        Listener.BeginAcceptTcpClient(AddressOf Accept, Nothing)
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(Listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Private Sub Accept(ByVal Result As IAsyncResult)
        Dim Client As TcpClient
        Try
            Client = Listener.EndAcceptTcpClient(Result)
            Listener.BeginAcceptTcpClient(AddressOf Accept, Nothing)
        Catch ex As ObjectDisposedException
            Return
        End Try
        Using Connection As TcpClient = Client, Reader As New StreamReader(Connection.GetStream()), Writer As New StreamWriter(Connection.GetStream()) With {.AutoFlush = True, .NewLine = vbCrLf}
            Dim Message As New System.Text.StringBuilder
            Writer.WriteLine("220 localhost")
            Do
                Dim Line As String = Reader.ReadLine()
                If Line Is Nothing Then Exit Do
                Dim Command As String = Line.ToUpperInvariant()
                If Command.StartsWith("QUIT") Then Writer.WriteLine("221 bye") : Exit Do
                If Command.StartsWith("DATA") Then
                    Writer.WriteLine("354 end with .")
                    Line = Reader.ReadLine()
                    Do Until Line Is Nothing OrElse Line = "."
                        Message.AppendLine(Line)
                        Line = Reader.ReadLine()
                    Loop
                    Messages.Enqueue(Message.ToString())
                    Message.Clear()
                ElseIf Command.StartsWith("RCPT") Then
                    Message.AppendLine(Line)
                End If
                Writer.WriteLine("250 ok")
            Loop
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Stop()
    End Sub
End Class
