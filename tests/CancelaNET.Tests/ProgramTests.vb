''' <summary>
''' CancelaNet.exe: its start signs the user in and hands the option key to the cancellations' dispatcher, which runs
''' the installer's option for its host and tells it its progress through the pipe; a wrong password or an unknown
''' key ends with the user told why.
''' </summary>
Public Class ProgramTests

    ''' <summary>
    ''' Lorvavex.config in the folder given, pointing at the stand-in's project. Run in process, the program reads it from
    ''' the test host's folder (Application.StartupPath), where the test removes it afterwards.
    ''' </summary>
    Private Shared Sub WriteConfig(ByVal StandIn As SqlServerStandIn, ByVal Folder As String)
        Dim Config As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = StandIn.Config()
        Dim Written As New LORVAVEX.EVRERA.BusinessLayer.CLS_Config99("Lorvavex", Folder & "\")
        Written.Server = Config.Server : Written.Username = Config.Username : Written.Password = Config.Password : Written.DbSystem = Config.DbSystem
        Written.ServerPassword = Config.ServerPassword : Written.UsernamePassword = Config.UsernamePassword : Written.PasswordPassword = Config.PasswordPassword : Written.DbPass = Config.DbPass
        Written.ServerEstuder = Config.ServerEstuder : Written.UsernameEstuder = Config.UsernameEstuder : Written.PasswordEstuder = Config.PasswordEstuder : Written.DbEstuder = Config.DbEstuder
        Written.ProjectCode = "1" : Written.ProjectName = "Demo"
        Written.LoadXMLSchema() : Written.Save()
        LORVAVEX.EVRERA.GLOBAL.CONFIG = Nothing
    End Sub

    <Fact>
    Public Sub CancelaNet_runs_its_installer_option_and_tells_its_host_the_progress()
        Dim Program As String = New Uri(GetType(LORVAVEX.MINETRA.CancellationMenuOptions).Assembly.CodeBase).LocalPath
        Using StandIn As New SqlServerStandIn()
            CancellationTests.CheckProject(StandIn)
            WriteConfig(StandIn, Path.GetDirectoryName(Program))
            Using Host As New PipeHost(LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.PipeServerName)
                ' (on a new project the installer then stops at the certificates' table, see README)
                Assert.Contains("P_100", Host.Run(Program, "admin admin PB_CANCELACION_CFDI_CMD"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub A_wrong_password_or_an_unknown_option_is_told_to_the_user()
        Using StandIn As New SqlServerStandIn()
            Try
                CancellationTests.CheckProject(StandIn)
                WriteConfig(StandIn, Application.StartupPath)
                Using Closer As New DialogCloser()
                    LORVAVEX.MINETRA.Program.Main({"admin", "wrong", "PCAN", "0"})
                    LORVAVEX.MINETRA.Program.Main({"admin", "admin", "NOSUCHOPTION"})
                    Assert.Equal({"No existe el usuario", "La opción NOSUCHOPTION no existe."}, Closer.Texts)
                End Using
            Finally
                File.Delete(Path.Combine(Application.StartupPath, "Lorvavex.config"))
                LORVAVEX.EVRERA.GLOBAL.CONFIG = Nothing
                LORVAVEX.EVRERA.GLOBAL.gUsuario = Nothing
            End Try
        End Using
    End Sub

End Class
