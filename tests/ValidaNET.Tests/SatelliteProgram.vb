''' <summary>
''' A satellite program started as its host starts it: on the stand-in's project (checked as a new
''' installation checks it), with Lorvavex.config beside the program, and the host's end of the pipe that
''' CHKAUTO writes its progress or its error to.
''' </summary>
Public Module SatelliteProgram

    ''' <summary>The project on the stand-in, after the project check a new installation runs first.</summary>
    Public Sub CheckProject(ByVal StandIn As SqlServerStandIn)
        Dim Address As String = "127.0.0.1," & StandIn.Port
        Dim Project As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo With {
            .Id = 1, .ProjectKey = "1", .ConfigurationName = "Demo",
            .EbookServer = Address, .EbookDatabase = "System", .EbookUser = SqlServerStandIn.User, .EbookPassword = SqlServerStandIn.Password,
            .PasswordServer = Address, .PasswordDatabase = "Pass", .PasswordUser = SqlServerStandIn.User, .PasswordPassword = SqlServerStandIn.Password,
            .EstuderServer = Address, .EstuderDatabase = "Estuder", .EstuderUser = SqlServerStandIn.User, .EstuderPassword = SqlServerStandIn.Password}
        Assert.True(New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project().VerifyProjectDatabases(Project))
    End Sub

    ''' <summary>Lorvavex.config beside the program (the folder as the program names it), on the stand-in.</summary>
    Public Sub WriteConfig(ByVal StandIn As SqlServerStandIn, ByVal Program As String)
        Dim Config As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = StandIn.Config()
        Dim Written As New LORVAVEX.EVRERA.BusinessLayer.CLS_Config99("Lorvavex", Path.GetDirectoryName(Program) & "\")
        Written.Server = Config.Server : Written.Username = Config.Username : Written.Password = Config.Password : Written.DbSystem = Config.DbSystem
        Written.ServerPassword = Config.ServerPassword : Written.UsernamePassword = Config.UsernamePassword : Written.PasswordPassword = Config.PasswordPassword : Written.DbPass = Config.DbPass
        Written.ServerEstuder = Config.ServerEstuder : Written.UsernameEstuder = Config.UsernameEstuder : Written.PasswordEstuder = Config.PasswordEstuder : Written.DbEstuder = Config.DbEstuder
        Written.ProjectCode = "1" : Written.ProjectName = "Demo"
        Written.LoadXMLSchema() : Written.Save()
    End Sub

    ''' <summary>Runs the program with admin admin CHKAUTO as its host does: the messages it writes to the pipe Server.</summary>
    Public Function RunChkAuto(ByVal Program As String, ByVal Server As String) As String
        Using Host As New PipeHost(Server)
            Return Host.Run(Program, "admin admin CHKAUTO")
        End Using
    End Function

    Public Function BookCount(ByVal StandIn As SqlServerStandIn) As Integer
        Using Connection As New Data.SqlClient.SqlConnection(StandIn.ConnectionString("System")), Count As New Data.SqlClient.SqlCommand("SELECT COUNT(*) FROM CONF_BLOQ", Connection)
            Connection.Open()
            Return CInt(Count.ExecuteScalar())
        End Using
    End Function

End Module
