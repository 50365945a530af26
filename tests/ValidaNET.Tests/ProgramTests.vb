Imports LORVAVEX.MINETRA.Satelites.ValidaNET

''' <summary>
''' ValidaNET.exe &lt;login&gt; &lt;password&gt; &lt;code&gt;: CHKAUTO runs the installer on the project and tells
''' its host (the pipe MyApplication.Server) its progress or its error; a folder of received CFD XML is
''' imported through the import window, which refuses a file that is no CFDI.
''' </summary>
Public Class ProgramTests

    Private Shared ReadOnly Program As String = GetType(MOD_General).Assembly.Location

    ''' <summary>Runs ValidaNET.exe admin admin CHKAUTO on the pipe its start names (MyApplication.Server).</summary>
    Private Shared Function RunChkAuto() As String
        Return SatelliteProgram.RunChkAuto(Program, LORVAVEX.MINETRA.Satelites.ValidaNET.My.MyApplication.Server)
    End Function

    <Fact>
    Public Sub CHKAUTO_installs_the_books_once_and_reports_its_progress()
        Using StandIn As New SqlServerStandIn()
            CheckProject(StandIn)
            WriteConfig(StandIn, Program)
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
            WriteConfig(StandIn, Program)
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
