Imports System.Collections.ObjectModel
Imports System.Reflection
Imports Microsoft.VisualBasic.ApplicationServices

' The jobs share the programs' global configuration (LORVAVEX.EVRERA.GLOBAL), so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The start: its command-line file (ValidarParametrosStartUP) and the check that the project's
''' databases answer before the program goes on (DatabaseHelpers.ValidateConnectionStrings).
''' </summary>
Public Class StartupTests

    Private Shared Function ValidarParametrosStartUP(ByVal ParamArray Args As String()) As Boolean
        Dim App As Type = Type.GetType("My.MyApplication, Estuder", True)
        Dim Method As MethodInfo = App.GetMethod("ValidarParametrosStartUP", BindingFlags.NonPublic Or BindingFlags.Static)
        Return CBool(Method.Invoke(Nothing, {New StartupEventArgs(New ReadOnlyCollection(Of String)(Args))}))
    End Function

    <Fact>
    Public Sub A_file_naming_this_program_moves_the_start_to_the_files_folder()
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "estuder-start-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Dim StartFile As String = Path.Combine(Folder, "proyecto.est")
        File.WriteAllText(StartFile, Application.ExecutablePath & Environment.NewLine)
        Dim Before As String = Environment.CurrentDirectory
        Try
            Assert.False(ValidarParametrosStartUP(StartFile))
            Assert.Equal(Path.GetFullPath(Folder), Path.GetFullPath(Environment.CurrentDirectory))
        Finally
            Environment.CurrentDirectory = Before
            Directory.Delete(Folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub A_file_naming_another_program_starts_it_there_and_cancels_this_start()
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "estuder-start-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Dim Other As String = Path.Combine(Folder, "otro.sh")
        Dim Marker As String = Path.Combine(Folder, "started.txt")
        File.WriteAllText(Other, "#!/bin/sh" & vbLf & "pwd > """ & Marker & """" & vbLf)
        Process.Start("chmod", "+x """ & Other & """").WaitForExit()
        Dim StartFile As String = Path.Combine(Folder, "proyecto.est")
        File.WriteAllText(StartFile, Other & Environment.NewLine)
        Dim Before As String = Environment.CurrentDirectory
        Try
            Assert.True(ValidarParametrosStartUP(StartFile))
            Dim Deadline As DateTime = DateTime.Now.AddSeconds(20)
            Do Until File.Exists(Marker) AndAlso File.ReadAllText(Marker).Trim().Length > 0 OrElse DateTime.Now > Deadline
                Threading.Thread.Sleep(100)
            Loop
            Assert.Equal(Path.GetFullPath(Folder), File.ReadAllText(Marker).Trim())
            Assert.Equal(Before, Environment.CurrentDirectory)
        Finally
            Environment.CurrentDirectory = Before
            Directory.Delete(Folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub The_start_goes_on_only_while_the_projects_databases_answer()
        Using StandIn As New SqlServerStandIn()
            LORVAVEX.EVRERA.GLOBAL.CONFIG = StandIn.Config()
            Assert.True(DatabaseHelpers.ValidateConnectionStrings())
        End Using
        ' The stand-in has stopped: the same configuration no longer answers (to a new start, which
        ' holds no pooled connections).
        Data.SqlClient.SqlConnection.ClearAllPools()
        Assert.False(DatabaseHelpers.ValidateConnectionStrings())
    End Sub

End Class
