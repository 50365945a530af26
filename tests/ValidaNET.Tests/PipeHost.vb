Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The host's end of the pipe a program writes its progress to (ValidaNET's MyApplication.Server,
''' ChkNet's PipeServerName), in a folder of the test's own: Mono keeps a named pipe as the Unix socket
''' CoreFxPipe_&lt;name&gt; in the temporary folder, so the program, started with TMPDIR at that folder,
''' connects here and not to another test's or installer's host of the same name.
''' </summary>
Public NotInheritable Class PipeHost
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "pipe-" & Guid.NewGuid().ToString("N").Substring(0, 8))
    Private ReadOnly Listener As New Socket(AddressFamily.Unix, SocketType.Stream, ProtocolType.Unspecified)

    Public Sub New(ByVal Name As String)
        Directory.CreateDirectory(Folder)
        Listener.Bind(New UnixEndPoint(Path.Combine(Folder, "CoreFxPipe_" & Name)))
        Listener.Listen(1)
    End Sub

    ''' <summary>Runs the program under mono with its arguments: all that it writes to the pipe.</summary>
    Public Function Run(ByVal Program As String, ByVal Arguments As String) As String
        Dim Start As New ProcessStartInfo("mono", String.Format("""{0}"" {1}", Program, Arguments)) With {.UseShellExecute = False}
        Start.EnvironmentVariables("TMPDIR") = Folder
        Using Started As Process = Process.Start(Start)
            Dim Accepting As IAsyncResult = Listener.BeginAccept(Nothing, Nothing)
            Assert.True(Accepting.AsyncWaitHandle.WaitOne(120000), "the program did not connect to its host")
            Using Reader As New StreamReader(New NetworkStream(Listener.EndAccept(Accepting), True), Text.Encoding.ASCII)
                Dim Messages As String = Reader.ReadToEnd()
                Assert.True(Started.WaitForExit(60000), "the program did not end")
                Return Messages
            End Using
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Close()
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>A socket address of the Unix family: the file's path after the family.</summary>
    Private NotInheritable Class UnixEndPoint
        Inherits EndPoint

        Private ReadOnly File As String

        Public Sub New(ByVal File As String)
            Me.File = File
        End Sub

        Public Overrides ReadOnly Property AddressFamily As AddressFamily
            Get
                Return AddressFamily.Unix
            End Get
        End Property

        Public Overrides Function Serialize() As SocketAddress
            Dim Bytes As Byte() = Text.Encoding.UTF8.GetBytes(File)
            Dim Address As New SocketAddress(AddressFamily.Unix, Bytes.Length + 3)
            For Index As Integer = 0 To Bytes.Length - 1
                Address(Index + 2) = Bytes(Index)
            Next
            Return Address
        End Function

        Public Overrides Function Create(ByVal Address As SocketAddress) As EndPoint
            Return Me
        End Function
    End Class

End Class
