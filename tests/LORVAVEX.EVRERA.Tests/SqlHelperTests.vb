Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Clases
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess

''' <summary>
''' SqlHelper, CLS_CHKConnections and the sign-in (CLS_USUARIO) over System.Data.SqlClient against
''' the SQL Server stand-in, on the schema of database/.
''' </summary>
Public Class SqlHelperTests
    Implements IClassFixture(Of SqlServerStandIn)

    Private ReadOnly Server As SqlServerStandIn
    Private ReadOnly Pass As String
    Private ReadOnly SystemDb As String

    Public Sub New(ByVal Server As SqlServerStandIn)
        Me.Server = Server
        Pass = Server.ConnectionString("Pass")
        SystemDb = Server.ConnectionString("System")
    End Sub

    <Fact>
    Public Sub StartChecksReachTheDatabasesAndRefuseAWrongLogin()
        Assert.True(Server.Config().VerifyConnectionToDatabases())
        Assert.True(SqlHelper.VerifyDatabaseConnection("127.0.0.1," & Server.Port, SqlServerStandIn.User, SqlServerStandIn.Password, "Pass"))
        Assert.False(SqlHelper.VerifyDatabaseConnection(Server.ConnectionString("Pass", "wrong")))
    End Sub

    <Fact>
    Public Sub SignInAcceptsTheRightPasswordOnly()
        Assert.True(CLS_USUARIO.ExistUsuario_("admin", "admin", Pass))
        Assert.False(CLS_USUARIO.ExistUsuario_("admin", "Admin", Pass))
    End Sub

    <Fact>
    Public Sub LoginFormSignsTheUserIn()
        [GLOBAL].CONFIG = Server.Config()
        Using Form As New LORVAVEX.EVRERA.Forms.Login()
            Form.Show()
            Form.Controls.Find("txtLogin", True)(0).Text = "admin"
            Form.Controls.Find("txtPassword", True)(0).Text = "admin"
            CType(Form.Controls.Find("btnAceptar", True)(0), System.Windows.Forms.Button).PerformClick()
            Assert.True(Form.Usuario.Existe)
            Assert.Equal("Administrador", Form.Usuario.Nombre)
            Assert.Equal("admin", Form.Usuario.Password)
        End Using
    End Sub

    <Fact>
    Public Sub QueriesReturnRowsCountsAndValues()
        ' Pass's table read through the System database's connection, by its three-part name.
        Dim Users As DataTable = SqlHelper.ExecuteDatatable("SELECT TOP 1 ID, LOGIN, NIVEL, HORAINI FROM [Pass].[dbo].[dbTABPASS] WHERE LOGIN = @LOGIN",
                                                          New Hashtable From {{"@LOGIN", "ADMIN"}}, SystemDb, 30)
        Assert.Equal(1, Users.Rows.Count)
        Assert.Equal(GetType(Integer), Users.Columns("NIVEL").DataType)
        Assert.Equal(GetType(DateTime), Users.Columns("HORAINI").DataType)

        Dim Insert As String = "INSERT INTO [dbo].[Bitacora]([Folio],[Hora],[Fecha],[Tipo],[Eventos],[Terminal]) VALUES(41,'10:00',GETDATE(),1,N'entrada','PC')"
        Assert.Equal(1, SqlHelper.ExecuteNonQuery(Insert, SystemDb))
        Assert.Equal(1, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM Bitacora WHERE Folio = 41 AND Fecha <= GETDATE()", SystemDb)))
    End Sub

    <Fact>
    Public Sub StoredProcedureGivesItsRowAndOutputParameter()
        SqlHelper.ExecuteNonQuery("CREATE PROCEDURE UserByLogin @LOGIN NVARCHAR(50), @NOMBRE NVARCHAR(100) OUTPUT AS" & vbCrLf &
                                  "BEGIN" & vbCrLf & "SELECT @NOMBRE = NOMBREPW FROM dbTABPASS WHERE LOGIN = @LOGIN" & vbCrLf &
                                  "SELECT ID FROM dbTABPASS WHERE LOGIN = @LOGIN" & vbCrLf & "END", Pass)
        Dim Output As New Hashtable From {{"@NOMBRE", Nothing}}
        Dim Id As Object = SqlHelper.ExecuteStoredProcedure("UserByLogin", New Hashtable From {{"@LOGIN", "admin"}}, Output, Pass, 30)
        Assert.Equal(1, CInt(Id))
        Assert.Equal("Administrador", Output("@NOMBRE"))
    End Sub

    <Fact>
    Public Sub SharedConnectionsRollBackTogether()
        [GLOBAL].CONFIG = Server.Config()
        Dim Connections As New CLS_CHKConnections()
        Connections.StartConnectionsAndTransactions()
        SqlHelper.CHKConnections = Connections
        Try
            SqlHelper.ExecuteNonQuery("INSERT INTO Bitacora (Folio, Tipo, Eventos) VALUES (77, 1, 'en transaccion')", [GLOBAL].CONFIG.SystemConnectionString)
            Assert.Equal(1, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM Bitacora WHERE Folio = 77", [GLOBAL].CONFIG.SystemConnectionString)))
            Connections.CloseWithRollBack()
        Finally
            SqlHelper.CHKConnections = Nothing
        End Try
        Assert.Equal(0, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM Bitacora WHERE Folio = 77", SystemDb)))
    End Sub

    <Fact>
    Public Sub ServerErrorReachesTheCaller()
        Dim Failure As Exception = Assert.ThrowsAny(Of Exception)(Function() SqlHelper.ExecuteDatatable("SELECT * FROM NoSuchTable", Pass))
        Assert.Contains("Invalid object name 'NoSuchTable'", Failure.Message)
    End Sub
End Class
