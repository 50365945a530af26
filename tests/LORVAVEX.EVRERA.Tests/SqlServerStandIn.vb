Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Starts the SQL Server stand-in (stubs/SqlServer, built by the solution) on a free port of
''' 127.0.0.1, with a new data folder made from the scripts of database/, and stops it at the end.
''' </summary>
Public Class SqlServerStandIn
    Implements IDisposable

    Public Const User As String = "sa"
    Public Const Password As String = "StandIn#1"
    Public ReadOnly Port As Integer
    Private ReadOnly DataFolder As String = Path.Combine(Path.GetTempPath(), "sqlserver-standin-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Server As Process

    Public Sub New()
        Dim Root As String = RepositoryRoot()
        Dim Dll As String = Path.Combine(Root, "stubs", "SqlServer", "bin", "Debug", "net10.0", "SqlServer.dll")
        If Not File.Exists(Dll) Then
            ' The solution build makes it; a test run of this project alone builds it here.
            Using Build As Process = Process.Start(New ProcessStartInfo("dotnet", "build """ & Path.Combine(Root, "stubs", "SqlServer", "SqlServer.csproj") & """") With {.UseShellExecute = False})
                Build.WaitForExit()
            End Using
        End If
        ' The stand-in says on its output when it listens: a port that another test's stand-in took between the probe and
        ' the start makes it stop, and another free port is tried, so that no test talks to another's server.
        For Attempt As Integer = 1 To 5
            Dim Listener As New TcpListener(IPAddress.Loopback, 0)
            Listener.Start()
            Port = CType(Listener.LocalEndpoint, IPEndPoint).Port
            Listener.Stop()
            Dim Start As New ProcessStartInfo("dotnet", String.Format("""{0}"" --port {1} --data ""{2}"" --init ""{3}"" --user {4} --password ""{5}""",
                                                                      Dll, Port, DataFolder, Path.Combine(Root, "database"), User, Password)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
            Dim Listening As New Threading.ManualResetEvent(False)
            Server = New Process With {.StartInfo = Start}
            AddHandler Server.OutputDataReceived, Sub(Sender, Line) If Line.Data IsNot Nothing AndAlso Line.Data.Contains("listening on") Then Listening.Set()
            Server.Start()
            Server.BeginOutputReadLine()
            Dim Deadline As DateTime = DateTime.Now.AddSeconds(60)
            Do Until Listening.WaitOne(200)
                If Server.HasExited Then Exit Do
                If DateTime.Now > Deadline Then Throw New TimeoutException("The SQL Server stand-in did not start listening")
            Loop
            If Listening.WaitOne(0) Then Exit Sub
        Next
        Throw New InvalidOperationException("The SQL Server stand-in stopped with code " & Server.ExitCode)
    End Sub

    Public Function ConnectionString(ByVal Database As String, Optional ByVal LoginPassword As String = Password) As String
        Return String.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User Id={2};Password={3}", Port, Database, User, LoginPassword)
    End Function

    ''' <summary>
    ''' A configuration (as the programs read it from Lorvavex.config) whose three databases are the
    ''' stand-in's System, Pass and Estuder.
    ''' </summary>
    Public Function Config() As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99
        Dim Server As String = "127.0.0.1," & Port
        Dim C As New LORVAVEX.EVRERA.BusinessLayer.CLS_Config99("Lorvavex", DataFolder)
        C.Server = Server : C.Username = User : C.Password = Password : C.DbSystem = "System"
        C.ServerPassword = Server : C.UsernamePassword = User : C.PasswordPassword = Password : C.DbPass = "Pass"
        C.ServerEstuder = Server : C.UsernameEstuder = User : C.PasswordEstuder = Password : C.DbEstuder = "Estuder"
        Return C
    End Function

    Private Shared Function RepositoryRoot() As String
        ' The test runner may run a shadow copy; the assembly's code base and the base folder
        ' still name the build folder.
        Dim Starts As String() = {New Uri(GetType(SqlServerStandIn).Assembly.CodeBase).LocalPath, AppDomain.CurrentDomain.BaseDirectory, Environment.CurrentDirectory}
        For Each Start As String In Starts
            Dim Folder As String = Path.GetDirectoryName(Start)
            Do While Not String.IsNullOrEmpty(Folder)
                If Directory.Exists(Path.Combine(Folder, "database")) AndAlso Directory.Exists(Path.Combine(Folder, "stubs", "SqlServer")) Then Return Folder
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
        Try
            Directory.Delete(DataFolder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
