''' <summary>eFacturas' installer on a new project.</summary>
Public Class InstallerTests
    Implements IClassFixture(Of FacturakProject)

    Private ReadOnly Project As FacturakProject

    Public Sub New(ByVal Project As FacturakProject)
        Me.Project = Project
    End Sub

    <Fact>
    Public Sub TheInstallerCreatesItsBooksOnceAndTheMenuThatStartsEFacturas()
        Assert.All(Project.InstallerResults, Sub(Result) Assert.NotEqual(0, Result))
        For Each Book In {"CFDs", "Series", "Certificados", "FoliosControl"}
            Assert.Equal(1, CInt(Project.Scalar("SELECT COUNT(*) FROM CONF_BLOQ WHERE [Name] = '" & Book & "'")))
        Next
    End Sub
End Class
