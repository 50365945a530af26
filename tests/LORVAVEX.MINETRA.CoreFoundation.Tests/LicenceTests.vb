Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

''' <summary>The licence checks against a licence service that refuses everything.</summary>
Public Class LicenceTests
    Implements IClassFixture(Of SqlServerStandIn), IClassFixture(Of LicenseServiceStandIn)

    Private ReadOnly Sql As SqlServerStandIn

    Public Sub New(ByVal Sql As SqlServerStandIn, ByVal Service As LicenseServiceStandIn)
        Me.Sql = Sql
        Dim Config As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = Sql.Config()
        Config.LicenseSerial = "SERIAL-0001"
        [GLOBAL].CONFIG = Config
    End Sub

    ''' <summary>
    ''' A licence that was enabled at yesterday's check is checked again today; the service does
    ''' not know it, so the program's licence is not valid.
    ''' </summary>
    <Fact>
    Public Sub MinetraLicenceIsRefusedWhenTheServiceRefuses()
        Dim Local As New CLS_LocalLicense
        Local.Save(New CLS_LocalLicenseInfo With {.LicenseId = 1, .Enabled = True, .LastVerification = Now.AddDays(-1), .ExpirationDate = Now.AddYears(1)})

        Assert.False(New CLS_LicenseVerification().VerifyLicenseMinetra())
    End Sub

    ''' <summary>The service answers, but grants no licence and no satellite serial.</summary>
    <Fact>
    Public Sub ServiceGrantsNoLicenceAndNoSatelliteSerial()
        Dim Proxy As New CLS_LicenseServiceProxy
        Assert.Equal(CLS_LicenseServiceProxy.eActiveService.LicenseService, Proxy.LicenseServiceActive())

        Dim License As CLS_LicenseInfo = Proxy.GetLicense([GLOBAL].CONFIG.LicenseSerial)
        Assert.Null(License)
        Assert.False(Proxy.ValidateLicense(License))
        Assert.Null(New CLS_SatelliteBAL().GetSatelliteSerialKey("ANSJ", [GLOBAL].CONFIG.LicenseSerial))
    End Sub
End Class
