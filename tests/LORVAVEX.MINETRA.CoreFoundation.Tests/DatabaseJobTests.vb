Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

''' <summary>Jobs that keep their data in the project's databases, run against the SQL Server stand-in.</summary>
Public Class DatabaseJobTests
    Implements IClassFixture(Of SqlServerStandIn)

    Public Sub New(ByVal Sql As SqlServerStandIn)
        [GLOBAL].CONFIG = Sql.Config()
        [GLOBAL].gUsuario = New LORVAVEX.EVRERA.Classes.CLS_USUARIO With {.ID = 1}
    End Sub

    ''' <summary>An entry written to the audit log is found there.</summary>
    <Fact>
    Public Sub AuditLogKeepsTheEntry()
        Dim Log As New CLS_Bitacora
        Dim Since As Date = Now.AddMinutes(-1)
        Log.PushBitacora(1, CLS_BitacoraInfo.eType.Error, "Fallo de prueba")

        Assert.True(Log.ExisteEnBitacora(Since, Now.AddMinutes(1), CLS_BitacoraInfo.eType.Error))
    End Sub

    ''' <summary>A satellite installer that names its menu entries installs each one once.</summary>
    <Fact>
    Public Sub MenuEntryByCodeIsCreatedOnce()
        Dim Menu As New CLS_MENU
        Dim First As Integer = Menu.CreateMenuItem("SPRF000000", 0, "Descargas SAT", "", "SATProcess")
        Dim Again As Integer = Menu.CreateMenuItem("SPRF000000", 0, "Descargas SAT", "", "SATProcess")

        Assert.True(First > 0)
        Assert.Equal(First, Again)
    End Sub

    ''' <summary>
    ''' A satellite expired weeks ago with no serial is stopped once it has been warned three
    ''' times (the warnings are counted in the audit log).
    ''' </summary>
    <Fact>
    Public Sub ExpiredSatelliteIsStoppedAfterThreeWarnings()
        Dim Satellites As New CLS_SatelliteBAL
        Satellites.RegisterSatellite("ANSJ", "1.0.0.0")
        Satellites.UpdateSatellite("ANSJ", Now.AddDays(-30), Now.AddDays(-30), False)
        Dim Log As New CLS_Bitacora
        For i As Integer = 1 To 3
            Log.PushBitacora(1, CLS_BitacoraInfo.eType.System, "ANSJ: Aviso expiración de su licencia.")
        Next

        Assert.False(Satellites.VerifyProductExpiration("ANSJ"))
    End Sub

    ''' <summary>A risk saved in the risk centre is listed under its level.</summary>
    <Fact>
    Public Sub RiskIsListedUnderItsLevel()
        Dim Risks As New CLS_Risks_BAL
        Risks.SaveRiskAndPermitsWithOutTransaction(New CLS_Risks_Info With {.Key = "R-001", .Name = "Facturas sin timbrar", .Description = "",
                                                                             .RiskLevel = CLS_Risks_Info.eRiskLevel.HIGH, .ModuleName = "Facturak", .Url = ""})

        Dim High As DataTable = Risks.GetAllRisksByLevel(CLS_Risks_Info.eRiskLevel.HIGH)
        Assert.Equal(1, High.Rows.Count)
        Assert.True(Risks.RiskExists("R-001"))
    End Sub
End Class
