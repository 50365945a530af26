Imports LORVAVEX.MINETRA.Satelites.ValidaNET

''' <summary>
''' ValidaNET.exe &lt;login&gt; &lt;password&gt; &lt;code&gt;: CHKAUTO runs the installer on the project and tells
''' its host (the pipe MyApplication.Server) its progress or its error; a folder of received CFD XML is
''' imported through the import window, which refuses a file that is no CFDI.
''' </summary>
Public Class ProgramTests

    Private Shared ReadOnly Program As String = GetType(MOD_General).Assembly.Location

    ''' <summary>The project on the stand-in, after the project check a new installation runs first.</summary>
    Private Shared Sub CheckProject(ByVal StandIn As SqlServerStandIn)
        Dim Address As String = "127.0.0.1," & StandIn.Port
        Dim Project As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo With {
            .Id = 1, .ProjectKey = "1", .ConfigurationName = "Demo",
            .EbookServer = Address, .EbookDatabase = "System", .EbookUser = SqlServerStandIn.User, .EbookPassword = SqlServerStandIn.Password,
            .PasswordServer = Address, .PasswordDatabase = "Pass", .PasswordUser = SqlServerStandIn.User, .PasswordPassword = SqlServerStandIn.Password,
            .EstuderServer = Address, .EstuderDatabase = "Estuder", .EstuderUser = SqlServerStandIn.User, .EstuderPassword = SqlServerStandIn.Password}
        Assert.True(New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project().VerifyProjectDatabases(Project))
    End Sub

    ''' <summary>Lorvavex.config beside the program (the folder as the program names it), on the stand-in.</summary>
    Private Shared Sub WriteConfig(ByVal StandIn As SqlServerStandIn)
        Dim Config As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = StandIn.Config()
        Dim Written As New LORVAVEX.EVRERA.BusinessLayer.CLS_Config99("Lorvavex", Path.GetDirectoryName(Program) & "\")
        Written.Server = Config.Server : Written.Username = Config.Username : Written.Password = Config.Password : Written.DbSystem = Config.DbSystem
        Written.ServerPassword = Config.ServerPassword : Written.UsernamePassword = Config.UsernamePassword : Written.PasswordPassword = Config.PasswordPassword : Written.DbPass = Config.DbPass
        Written.ServerEstuder = Config.ServerEstuder : Written.UsernameEstuder = Config.UsernameEstuder : Written.PasswordEstuder = Config.PasswordEstuder : Written.DbEstuder = Config.DbEstuder
        Written.ProjectCode = "1" : Written.ProjectName = "Demo"
        Written.LoadXMLSchema() : Written.Save()
    End Sub

    ''' <summary>Runs ValidaNET.exe admin admin CHKAUTO as its host does: the messages it writes to the pipe.</summary>
    Private Shared Function RunChkAuto() As String
        ' The pipe the program's start names (MyApplication.Server), in byte mode: Mono has no message mode.
        Using Host As New PipeHost(LORVAVEX.MINETRA.Satelites.ValidaNET.My.MyApplication.Server)
            Return Host.Run(Program, "admin admin CHKAUTO")
        End Using
    End Function

    Private Shared Function BookCount(ByVal StandIn As SqlServerStandIn) As Integer
        Using Connection As New Data.SqlClient.SqlConnection(StandIn.ConnectionString("System")), Count As New Data.SqlClient.SqlCommand("SELECT COUNT(*) FROM CONF_BLOQ", Connection)
            Connection.Open()
            Return CInt(Count.ExecuteScalar())
        End Using
    End Function

    <Fact>
    Public Sub CHKAUTO_installs_the_books_once_and_reports_its_progress()
        Using StandIn As New SqlServerStandIn()
            CheckProject(StandIn)
            WriteConfig(StandIn)
            Dim First As String = RunChkAuto()
            Assert.DoesNotContain("[ERROR]", First)
            Assert.Contains("[PROGRESS]100", First)
            Dim Books As Integer = BookCount(StandIn)
            Assert.DoesNotContain("[ERROR]", RunChkAuto())
            Assert.Equal(Books, BookCount(StandIn))
        End Using
    End Sub

    <Fact>
    Public Sub CHKAUTO_tells_its_host_the_error_of_a_project_without_the_book_catalogue()
        Using StandIn As New SqlServerStandIn()
            WriteConfig(StandIn)
            Using Connection As New Data.SqlClient.SqlConnection(StandIn.ConnectionString("System")), Drop As New Data.SqlClient.SqlCommand("DROP TABLE CONF_BLOQ", Connection)
                Connection.Open()
                Drop.ExecuteNonQuery()
            End Using
            Assert.StartsWith("[ERROR]:", RunChkAuto())
        End Using
    End Sub

    <Fact>
    Public Sub The_import_of_a_received_CFD_refuses_a_file_that_is_no_CFDI()
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "validanet-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Path.Combine(Folder, "factura.xml"), "<Factura><Total>10</Total></Factura>")
        Using StandIn As New SqlServerStandIn()
            CheckProject(StandIn)
            Try
                LORVAVEX.EVRERA.GLOBAL.gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("admin")
                Using Closer As New DialogCloser()
                    MOD_General.PerformImportCfd(Nothing, Folder, True)
                    Assert.Contains("Comprobantes importados: 0", Closer.Texts)
                End Using
                Assert.True(File.Exists(Path.Combine(Folder, "factura.xml")))
            Finally
                LORVAVEX.EVRERA.GLOBAL.CONFIG = Nothing
                LORVAVEX.EVRERA.GLOBAL.gUsuario = Nothing
                Directory.Delete(Folder, True)
            End Try
        End Using
    End Sub

End Class
