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
    ''' A disabled local licence last checked yesterday is checked again today; the service does
    ''' not know its serial, so the program's licence stays not valid.
    ''' </summary>
    <Fact>
    Public Sub MinetraLicenceIsRefusedWhenTheServiceRefuses()
        Dim Local As New CLS_LocalLicense
        Local.Save(New CLS_LocalLicenseInfo With {.LicenseId = 1, .Enabled = False, .LastVerification = Now.AddDays(-1), .ExpirationDate = Now.AddDays(-1)})

        Assert.False(New CLS_LicenseVerification().VerifyLicenseMinetra())
    End Sub
End Class
