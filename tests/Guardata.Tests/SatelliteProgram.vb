Imports System.IO.Pipes

''' <summary>
''' A satellite program started as its host starts it: on the stand-in's project (checked as a new
''' installation checks it), with Lorvavex.config beside the program, and the pipe ConnectionServer that
''' CHKAUTO writes its progress or its error to.
''' </summary>
Public Module SatelliteProgram

    Public Sub CheckProject(ByVal StandIn As SqlServerStandIn)
        Dim Address As String = "127.0.0.1," & StandIn.Port
        Dim Project As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo With {
            .Id = 1, .ProjectKey = "1", .ConfigurationName = "Demo",
            .EbookServer = Address, .EbookDatabase = "System", .EbookUser = SqlServerStandIn.User, .EbookPassword = SqlServerStandIn.Password,
            .PasswordServer = Address, .PasswordDatabase = "Pass", .PasswordUser = SqlServerStandIn.User, .PasswordPassword = SqlServerStandIn.Password,
            .EstuderServer = Address, .EstuderDatabase = "Estuder", .EstuderUser = SqlServerStandIn.User, .EstuderPassword = SqlServerStandIn.Password}
        Assert.True(New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project().VerifyProjectDatabases(Project))
    End Sub

    Public Sub WriteConfig(ByVal StandIn As SqlServerStandIn, ByVal Program As String)
        Dim Config As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = StandIn.Config()
        Dim Written As New LORVAVEX.EVRERA.BusinessLayer.CLS_Config99("Lorvavex", Path.GetDirectoryName(Program) & "\")
        Written.Server = Config.Server : Written.Username = Config.Username : Written.Password = Config.Password : Written.DbSystem = Config.DbSystem
        Written.ServerPassword = Config.ServerPassword : Written.UsernamePassword = Config.UsernamePassword : Written.PasswordPassword = Config.PasswordPassword : Written.DbPass = Config.DbPass
        Written.ServerEstuder = Config.ServerEstuder : Written.UsernameEstuder = Config.UsernameEstuder : Written.PasswordEstuder = Config.PasswordEstuder : Written.DbEstuder = Config.DbEstuder
        Written.ProjectCode = "1" : Written.ProjectName = "Demo"
        Written.LoadXMLSchema() : Written.Save()
    End Sub

    ''' <summary>Runs the program with admin admin CHKAUTO: the messages it writes to the pipe (byte mode: Mono has no message mode).</summary>
    Public Function RunChkAuto(ByVal Program As String) As String
        Using Host As New NamedPipeServerStream("ConnectionServer"),
              Run As Process = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" admin admin CHKAUTO", Program)) With {.UseShellExecute = False})
            Dim Connecting As IAsyncResult = Host.BeginWaitForConnection(Nothing, Nothing)
            Assert.True(Connecting.AsyncWaitHandle.WaitOne(120000), "the program did not connect to its host")
            Host.EndWaitForConnection(Connecting)
            Dim Messages As String = New StreamReader(Host, Text.Encoding.ASCII).ReadToEnd()
            Assert.True(Run.WaitForExit(60000), "the program did not end")
            Return Messages
        End Using
    End Function

End Module
