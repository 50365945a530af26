Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.Satelites.Facturak

''' <summary>
''' The MsDynamicsGP feedback (CLS_InterfazMsDynamicsGPDAO): the GP server of the "Conexion Servidor"
''' book stands in the global connection settings only for its insert.
''' </summary>
Public Class MsDynamicsGPTests
    Implements IClassFixture(Of FacturakProject)

    Private ReadOnly Project As FacturakProject

    Public Sub New(ByVal Project As FacturakProject)
        Me.Project = Project
    End Sub

    <Fact>
    Public Sub AGpServerThatCannotBeReachedLeavesTheGlobalSettingsAsTheyWere()
        Dim Table As String = "T_" & CInt(Project.Scalar("INSERT INTO CONF_BLOQ (Name, Status) VALUES ('Conexion Servidor', 0); SELECT SCOPE_IDENTITY()"))
        Project.Scalar(String.Format("CREATE TABLE [{0}] ([{0}_ID] INT, SRV_SERVER NVARCHAR(50), SRV_USER NVARCHAR(50), SRV_PASSWORD NVARCHAR(50), SRV_DBSYSTEM NVARCHAR(50), " &
            "CLT_SERVER NVARCHAR(50), CLT_USER NVARCHAR(50), CLT_PASSWORD NVARCHAR(50), CLT_DBSYSTEM NVARCHAR(50))", Table))
        Project.Scalar(String.Format("INSERT INTO [{0}] VALUES (1, '127.0.0.1,1', 'gp', 'clave', 'GP', '', '', '', '')", Table))
        Dim Config = [GLOBAL].CONFIG
        Dim Before As String() = {Config.Server, Config.Username, Config.PassConnectionString, Config.DbSystem}

        Assert.ThrowsAny(Of Exception)(Sub() Call New DataLayer.Interfaces.CLS_InterfazMsDynamicsGPDAO().Guardar_MsDynamicsGP_CLT(Nothing, Nothing))

        Assert.Equal(Before, {Config.Server, Config.Username, Config.PassConnectionString, Config.DbSystem})
    End Sub
End Class
