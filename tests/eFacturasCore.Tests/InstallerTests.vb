''' <summary>eFacturas' installer on a new project.</summary>
Public Class InstallerTests
    Implements IClassFixture(Of FacturakProject)

    Private ReadOnly Project As FacturakProject

    Public Sub New(ByVal Project As FacturakProject)
        Me.Project = Project
    End Sub

    <Fact>
    Public Sub TheInstallerCreatesItsBooksOnce()
        Assert.True(Project.InstallerResults(0) > 0)
        Assert.Equal(0, Project.InstallerResults(1))
        For Each Book In {"MDL_SERIE_KEY", "ConfiguracionCertificados", "eFact_GralConfig", "eFactCancelacion"}
            Assert.Equal(1, CInt(Project.Scalar("SELECT COUNT(*) FROM CONF_BLOQ WHERE [Name] = '" & Book & "'")))
        Next
    End Sub
End Class
