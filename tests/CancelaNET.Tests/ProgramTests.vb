''' <summary>
''' CancelaNet.exe runs its installer's option for its host and tells it its progress through the pipe.
''' </summary>
Public Class ProgramTests

    <Fact>
    Public Sub CancelaNet_runs_its_installer_option_and_tells_its_host_the_progress()
        Dim Program As String = New Uri(GetType(LORVAVEX.MINETRA.CancellationMenuOptions).Assembly.CodeBase).LocalPath
        Using StandIn As New SqlServerStandIn()
            CancellationTests.CheckProject(StandIn)
            Dim Config As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = StandIn.Config()
            Dim Written As New LORVAVEX.EVRERA.BusinessLayer.CLS_Config99("Lorvavex", Path.GetDirectoryName(Program) & "\")
            Written.Server = Config.Server : Written.Username = Config.Username : Written.Password = Config.Password : Written.DbSystem = Config.DbSystem
            Written.ServerPassword = Config.ServerPassword : Written.UsernamePassword = Config.UsernamePassword : Written.PasswordPassword = Config.PasswordPassword : Written.DbPass = Config.DbPass
            Written.ServerEstuder = Config.ServerEstuder : Written.UsernameEstuder = Config.UsernameEstuder : Written.PasswordEstuder = Config.PasswordEstuder : Written.DbEstuder = Config.DbEstuder
            Written.ProjectCode = "1" : Written.ProjectName = "Demo"
            Written.LoadXMLSchema() : Written.Save()
            LORVAVEX.EVRERA.GLOBAL.CONFIG = Nothing
            Using Host As New PipeHost(LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.PipeServerName)
                Assert.Contains("P_100", Host.Run(Program, "admin admin PB_CANCELACION_CFDI_CMD"))
            End Using
        End Using
    End Sub

End Class
