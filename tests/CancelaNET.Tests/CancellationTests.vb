Imports LORVAVEX.MINETRA.Satelites.CancelaNET.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects

''' <summary>
''' CancelaNET: its installer creates its books once; a CFDI of a mass cancellation is stored with
''' what the SAT and the PAC answered, or why they could not; CancelaNet.exe runs its installer's
''' option for its host and tells it its progress through the pipe.
''' </summary>
Public Class CancellationTests

    Private Shared Sub CheckProject(ByVal StandIn As SqlServerStandIn)
        Dim Address As String = "127.0.0.1," & StandIn.Port
        Dim Project As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo With {
            .Id = 1, .ProjectKey = "1", .ConfigurationName = "Demo",
            .EbookServer = Address, .EbookDatabase = "System", .EbookUser = SqlServerStandIn.User, .EbookPassword = SqlServerStandIn.Password,
            .PasswordServer = Address, .PasswordDatabase = "Pass", .PasswordUser = SqlServerStandIn.User, .PasswordPassword = SqlServerStandIn.Password,
            .EstuderServer = Address, .EstuderDatabase = "Estuder", .EstuderUser = SqlServerStandIn.User, .EstuderPassword = SqlServerStandIn.Password}
        Assert.True(New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project().VerifyProjectDatabases(Project))
        LORVAVEX.EVRERA.GLOBAL.gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("admin")
    End Sub

    Private Shared Function BooksNamed(ByVal StandIn As SqlServerStandIn, ByVal Name As String) As Integer
        Using Connection As New Data.SqlClient.SqlConnection(StandIn.ConnectionString("System")), Count As New Data.SqlClient.SqlCommand("SELECT COUNT(*) FROM CONF_BLOQ WHERE [Name] = @Name", Connection)
            Count.Parameters.AddWithValue("@Name", Name)
            Connection.Open()
            Return CInt(Count.ExecuteScalar())
        End Using
    End Function

    <Fact>
    Public Sub The_installer_creates_its_books_once_and_a_CFDI_to_cancel_is_stored_with_the_answer()
        Using StandIn As New SqlServerStandIn()
            Try
                CheckProject(StandIn)
                Call New CLS_Cancelacion_CHK().ExecuteAssemblyBookStructure()
                Call New CLS_Cancelacion_CHK().ExecuteAssemblyBookStructure()
                For Each Book In {"ComprobantesACancelar", "WebServiceConfig", "ClasificacionUsuario"}
                    Assert.Equal(1, BooksNamed(StandIn, Book))
                Next

                ' The SAT's status service is not reachable here: the request stays stored, not cancelled, with the reason.
                Dim Registro As CLS_ComprobantesACancelar_Info = New CLS_ComprobantesACancelar_BAL().CancelaComprobante(New CLS_ComprobantesACancelar_Info With {
                    .UUID = "aa285d21-56bb-4330-be1a-fefca62d4b29", .RFCEmisor = "AAA010101AAA", .RFCReceptor = "XAXX010101000", .Total = 116, .Observaciones = String.Empty})
                Assert.True(Registro.Id > 0)
                Assert.False(Registro.Cancelado)
                Assert.NotEmpty(Registro.Observaciones)
                Dim Stored As CLS_ComprobantesACancelar_Info = New LORVAVEX.MINETRA.Satelites.CancelaNET.DataLayer.CLS_ComprobantesACancelar_DAL().GetEntityObject(Registro.UUID)
                Assert.Equal(Registro.Id, Stored.Id)
                Assert.Equal(Registro.Observaciones, Stored.Observaciones)
                Assert.Single(New CLS_ComprobantesACancelar_BAL().GetVigentes().Rows.Cast(Of DataRow)().Where(Function(r) CStr(r("UUID")) = Registro.UUID))
            Finally
                LORVAVEX.EVRERA.GLOBAL.CONFIG = Nothing
                LORVAVEX.EVRERA.GLOBAL.gUsuario = Nothing
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub CancelaNet_runs_its_installer_option_and_tells_its_host_the_progress()
        Dim Program As String = GetType(LORVAVEX.MINETRA.CancellationMenuOptions).Assembly.Location
        Using StandIn As New SqlServerStandIn()
            CheckProject(StandIn)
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
