Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Starts the licence service stand-in (stubs/LicenseService) on a free port of 127.0.0.1 and
''' points CoreFoundation's licence-service setting at it; stops it at the end.
''' </summary>
Public Class LicenseServiceStandIn
    Implements IDisposable

    Public ReadOnly Url As String
    Private ReadOnly Server As Process

    Public Sub New()
        Dim Root As String = RepositoryRoot()
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        Dim Port As Integer = CType(Listener.LocalEndpoint, IPEndPoint).Port
        Listener.Stop()
        Dim Dll As String = Path.Combine(Root, "stubs", "LicenseService", "bin", "Debug", "net10.0", "LicenseService.dll")
        If Not File.Exists(Dll) Then
            Using Build As Process = Process.Start(New ProcessStartInfo("dotnet", "build """ & Path.Combine(Root, "stubs", "LicenseService", "LicenseService.csproj") & """") With {.UseShellExecute = False})
                Build.WaitForExit()
            End Using
        End If
        Server = Process.Start(New ProcessStartInfo("dotnet", String.Format("""{0}"" --port {1}", Dll, Port)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Deadline As DateTime = DateTime.Now.AddSeconds(60)
        Do
            If Server.HasExited Then Throw New InvalidOperationException("The licence service stand-in stopped with code " & Server.ExitCode)
            Try
                Using Probe As New TcpClient()
                    Probe.Connect(IPAddress.Loopback, Port)
                    Exit Do
                End Using
            Catch ex As SocketException
                If DateTime.Now > Deadline Then Throw
                Threading.Thread.Sleep(200)
            End Try
        Loop
        Url = String.Format("http://127.0.0.1:{0}/Service.asmx", Port)
        Global.LORVAVEX.MINETRA.CoreFoundation.My.MySettings.Default("PrivoRia_MinetraLicenseService_Service") = Url
    End Sub

    Private Shared Function RepositoryRoot() As String
        Dim Starts As String() = {New Uri(GetType(LicenseServiceStandIn).Assembly.CodeBase).LocalPath, AppDomain.CurrentDomain.BaseDirectory, Environment.CurrentDirectory}
        For Each Start As String In Starts
            Dim Folder As String = Path.GetDirectoryName(Start)
            Do While Not String.IsNullOrEmpty(Folder)
                If Directory.Exists(Path.Combine(Folder, "stubs", "LicenseService")) Then Return Folder
                Folder = Path.GetDirectoryName(Folder)
            Loop
        Next
        Throw New DirectoryNotFoundException("No repository root above the test assembly.")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If Not Server.HasExited Then Server.Kill()
            Server.WaitForExit(10000)
        Catch ex As InvalidOperationException
        End Try
    End Sub
End Class
